Partial Public Class ClsKousinJ
    Public PrefectureNumber As Integer
    Public InsurerNumber As Integer
    Public YearMonth As Date
    Public FiscalYear As Date
    Public Division As Integer
    Public Category As Integer
    Private _checkKey As String
    Private _common As New ClsCommon

    ''' <summary>
    ''' Must be set before Open is called. It makes Open choose OdbcDatabase2 instead of
    ''' OdbcDatabase, and it makes Close skip Dispose. The constructors cannot see a True value,
    ''' because the field starts as False.
    ''' </summary>
    Public gBack As Boolean = False     'true:backupから
    ''' <summary>
    ''' Set when Open succeeds or when a supplied connection is adopted, and cleared again by Close.
    ''' </summary>
    Private _isConnected As Boolean = False
    '------------------------------------------------------------
    ' データベース接続 コンストラクタ
    '------------------------------------------------------------
    Public Sub New()

    End Sub
    '------------------------------------------------------------
    ' データベース接続 コンストラクタ
    '------------------------------------------------------------
    Public Sub New(ByVal _db As OdbcDatabase)
        ' Passing an existing connection shares it instead of opening a new one. With Nothing,
        ' Open runs at once, and since gBack is still False here the OdbcDatabase class is always
        ' chosen.
        If _db IsNot Nothing Then
            _database = _db
            _isConnected = True
        Else
            Call Open()
        End If
    End Sub

    '*******************************************************************************
    '   機能：データベース接続
    '   戻値：True：成功　False:失敗
    '*******************************************************************************
    Public Function Open() As Boolean
        'データベースクラス
        If gBack = True Then
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If

        ' Open starts as False, but every failure is rethrown. Callers therefore see either True
        ' or an exception whose message begins with "Open ".
        Open = False

        Try

            'データベースに接続
            _database.Connect()
            _isConnected = True

            Open = True

        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Same steps as the parameterless Open, except that pDsn is passed to Connect to name the ODBC
    ''' data source.
    ''' </summary>
    Public Function Open(ByVal pDsn As String) As Boolean
        'データベースクラス
        If gBack = True Then
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If

        Open = False

        Try

            'データベースに接続
            _database.Connect(pDsn)
            _isConnected = True

            Open = True

        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try

    End Function

    '*******************************************************************************
    '   機能：データベース切断
    '   戻値：True：成功　False:失敗
    '*******************************************************************************
    Public Function Close() As Boolean

        Close = False

        Try

            'データベースを切断
            _database.Disconnect()
            ' The database object is disposed only when gBack is False; with gBack True it is only
            ' disconnected. Any failure is rethrown with a "Close " prefix, so False is never
            ' returned.
            If gBack = False Then
                _database.Dispose()
            End If
            _isConnected = False

            Close = True

        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try

    End Function


    ''' <summary>
    ''' Recomputes the summary columns of each JISY01公 row for the current FiscalYear and
    ''' PrefectureNumber with HCD = 999. For each row it rereads the full record by PKSEQ, gathers
    ''' figures from JISY10公, JISY11公 and JISY07001C公 through Refer2, and writes them back with one
    ''' UPDATE per row. A connection must be open first, through Open or the constructor. The method
    ''' returns True or throws with a "J01公集2 " prefix.
    ''' </summary>
    Public Function J01公集2() As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim dr2 As Odbc.OdbcDataReader = Nothing

        J01公集2 = False

        Dim wSQL As String

        wSQL = "select "
        wSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        wSQL &= " from JISY01公 as tb1"


        ' Only PKSEQ is selected here. FiscalYear, a Date, is turned into text by VB string
        ' conversion inside the quotes, and HCD is fixed at 999, so InsurerNumber does not affect
        ' which rows are visited.
        wSQL &= ("  where tb1.NENDO =  '" & FiscalYear & "'  " & " and  " & "tb1.TCD =  " & PrefectureNumber.ToString & "  and  tb1.HCD = 999 ")

        Try

            ' dr stays open for the whole loop while the inner SELECT and the UPDATE are executed
            ' through the same _database.
            dr = _database.ExecuteSql2(wSQL)
            If dr.HasRows = True Then

                Do Until dr.Read = False

                    wSQL = ("select ")
                    wSQL &= (" tb1.NENDO as tb1_NENDO")
                    wSQL &= (",tb1.TUKI as tb1_TUKI")
                    wSQL &= (",tb1.TCD as tb1_TCD")
                    wSQL &= (",tb1.HCD as tb1_HCD")
                    wSQL &= (",tb1.DIV as tb1_DIV")
                    wSQL &= (",tb1.CHKKEY as tb1_CHKKEY")
                    wSQL &= (",tb1.J0061 as tb1_J0061")
                    wSQL &= (",tb1.J0062 as tb1_J0062")
                    wSQL &= (",tb1.J0063 as tb1_J0063")
                    wSQL &= (",tb1.J0064 as tb1_J0064")
                    wSQL &= (",tb1.J0065 as tb1_J0065")
                    wSQL &= (",tb1.J0071 as tb1_J0071")
                    wSQL &= (",tb1.J0072 as tb1_J0072")
                    wSQL &= (",tb1.J0073 as tb1_J0073")
                    wSQL &= (",tb1.J0074 as tb1_J0074")
                    wSQL &= (",tb1.J0081 as tb1_J0081")
                    wSQL &= (",tb1.J0082 as tb1_J0082")
                    wSQL &= (",tb1.J0083 as tb1_J0083")
                    wSQL &= (",tb1.J0084 as tb1_J0084")
                    wSQL &= (",tb1.J0091 as tb1_J0091")
                    wSQL &= (",tb1.J0092 as tb1_J0092")
                    wSQL &= (",tb1.J0093 as tb1_J0093")
                    wSQL &= (",tb1.J0094 as tb1_J0094")
                    wSQL &= (",tb1.J0121 as tb1_J0121")
                    wSQL &= (",tb1.J0122 as tb1_J0122")
                    wSQL &= (",tb1.J0123 as tb1_J0123")
                    wSQL &= (",tb1.J0124 as tb1_J0124")
                    wSQL &= (",tb1.J0141 as tb1_J0141")
                    wSQL &= (",tb1.J0142 as tb1_J0142")
                    wSQL &= (",tb1.J0143 as tb1_J0143")
                    wSQL &= (",tb1.J0144 as tb1_J0144")
                    wSQL &= (",tb1.SEL as tb1_SEL")
                    wSQL &= (",tb1.CDATE as tb1_CDATE")

                    wSQL &= (" from JISY01公 as tb1")

                    ' The PKSEQ comes from the outer row, so this query returns just the record
                    ' the loop is positioned on; the result of dr2.Read is not tested.
                    wSQL += (" where PKSEQ = " & dr("tb1_PKSEQ") & ";")


                    dr2 = _database.ExecuteSql2(wSQL)
                    dr2.Read()

                    Dim wnK6281 As Decimal
                    Dim wnK6282 As Decimal
                    Dim wnK6321 As Decimal
                    Dim wnK6381 As Decimal
                    Dim wnJ0062 As Decimal
                    Dim wnJ0063 As Decimal
                    Dim wnJ0064 As Decimal
                    Dim wnJ0065 As Decimal


                    ' The four wnK values come from JISY11公 for this prefecture and InsurerNumber.
                    ' For the first one, the text J0062-J0081 is handed to Refer2 as an expression
                    ' rather than a single column name.
                    wnK6281 = Refer2("JISY11公", "J0062-J0081", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    ' The four wnJ values come from the row's stored J0082, J0092, J0122 and
                    ' J0142. The UPDATE below never writes these columns, so they act as the
                    ' baseline that the new figures are compared against.
                    wnJ0062 = dr2("tb1_J0082") '企業数（公会計）
                    wnK6282 = Refer2("JISY11公", "J0112", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    wnJ0063 = dr2("tb1_J0092") '法人税割（公会計）
                    wnK6321 = Refer2("JISY11公", "J0132", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    wnJ0064 = dr2("tb1_J0122") '特別法人事業税収入額（公会計）
                    wnK6381 = Refer2("JISY11公", "J0172", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    wnJ0065 = dr2("tb1_J0142") '消費税（公会計）


                    ' Both totals add the same four pairs of figures, only in a different order,
                    ' so J0073 and J0074 compare like with like.
                    Dim wJ0071 As Decimal = (wnK6281 + wnK6282 + wnK6381 + wnK6321)
                    Dim wJ0072 As Decimal = (wnJ0062 + wnJ0063 + wnJ0065 + wnJ0064)


                    wSQL = "UPDATE JISY01公 SET "

                    ' Because + binds tighter than &, the DIV = 00 and DIV = 01 results from
                    ' JISY10公 are combined first and then appended to the SQL text. J0065 below
                    ' uses explicit parentheses for the same effect.
                    wSQL &= " J0061 =  " & Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber & " And DIV = 00", "") + Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber & " And DIV = 01", "")

                    ' J0062, J0063 and J0064 copy J5225, the J5264-J5333 expression and J5214 from
                    ' JISY07001C公. J0600B公集2 writes those same columns, so the values here reflect
                    ' whatever that method last stored.
                    wSQL &= ",J0062 =  " & Refer2("JISY07001C公", "J5225", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    '法人数調定 J5211は、ここではなく、07001(C)集計してから入る
                    '税額合計
                    wSQL &= ",J0063 =  " & Refer2("JISY07001C公", "J5264-J5333", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    '把握件数
                    wSQL &= ",J0064 =  " & Refer2("JISY07001C公", "J5214", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber, "")
                    '平均付加割額(円) 計算
                    wSQL &= ",J0065 =  " & (Refer2("JISY10公", "J0071", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber & " And DIV = 00", "") + Refer2("JISY10公", "J0071", "NENDO = '" & FiscalYear & "' And TCD = " & PrefectureNumber & " And HCD = " & InsurerNumber & " And DIV = 01", ""))

                    '納税義務者数（旧法）(人)	31
                    wSQL &= ",J0071 =  " & wJ0071
                    '税額合計（旧法）(円)	32
                    wSQL &= ",J0072 =  " & wJ0072
                    '増加額（旧法）(円)	33
                    wSQL &= ",J0073 =  " & If(wJ0071 - wJ0072 > 0, wJ0071 - wJ0072, 0)
                    '減少額（旧法）(円)	34
                    wSQL &= ",J0074 =  " & If(wJ0072 - wJ0071 > 0, wJ0072 - wJ0071, 0)

                    ' Each increase/decrease pair splits one difference into two non-negative
                    ' columns. With wnK6281 = 1,200 and wnJ0062 = 1,000, J0083 becomes 200 and
                    ' J0084 becomes 0; swapped, J0083 is 0 and J0084 is 200; equal values give 0
                    ' in both. J0073 and J0074 apply the same rule to wJ0071 and wJ0072.
                    wSQL &= ",J0081 =  " & wnK6281 '法人税割額（公会計）
                    wSQL &= ",J0083 =  " & If(wnK6281 - wnJ0062 > 0, wnK6281 - wnJ0062, 0) '増加額（公会計）
                    wSQL &= ",J0084 =  " & If(wnJ0062 - wnK6281 > 0, wnJ0062 - wnK6281, 0) '減少額（公会計）

                    wSQL &= ",J0091 =  " & wnK6282 '法人税割額（大法人）（公会計）
                    wSQL &= ",J0093 =  " & If(wnK6282 - wnJ0063 > 0, wnK6282 - wnJ0063, 0) '増加額（公会計）
                    wSQL &= ",J0094 =  " & If(wnJ0063 - wnK6282 > 0, wnJ0063 - wnK6282, 0) '減少額（公会計）

                    wSQL &= ",J0121 =  " & wnK6321 '特別法人事業税収入額（公会計）
                    wSQL &= ",J0123 =  " & If(wnK6321 - wnJ0064 > 0, wnK6321 - wnJ0064, 0) '増加額（公会計）
                    wSQL &= ",J0124 =  " & If(wnJ0064 - wnK6321 > 0, wnJ0064 - wnK6321, 0) '減少額（公会計）

                    wSQL &= ",J0141 =  " & wnK6381 '消費税（公会計）
                    wSQL &= ",J0143 =  " & If(wnK6381 - wnJ0065 > 0, wnK6381 - wnJ0065, 0) '増加額（公会計）
                    wSQL &= ",J0144 =  " & If(wnJ0065 - wnK6381 > 0, wnJ0065 - wnK6381, 0) '減少額（公会計）

                    ' The WHERE clause is added only after every SET clause is built, and PKSEQ
                    ' again ties this UPDATE to the outer row.
                    wSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Releasing the inner reader before ExecuteSql means only the outer reader is
                    ' open while the UPDATE runs on the same connection.
                    dr2.Dispose()
                    _database.ExecuteSql(wSQL)

                Loop

            End If

            ' This line is also reached when no HCD = 999 row exists. So True means that no
            ' statement failed, not that any row changed.
            J01公集2 = True
        Catch ex As Exception
            Throw New Exception("J01公集2 " & ex.Message, ex)
        Finally
            ' dr and dr2 are both disposed here. dr2 is also disposed inside the loop.
            If dr2 IsNot Nothing Then dr2.Dispose()
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Recomputes derived totals on JISY07001C公 rows for the current FiscalYear and
    ''' PrefectureNumber with HCD = 999. Each total is built from pairs of columns in the same row.
    ''' It follows the same pattern as J01公集2: read the keys in an outer loop, reread each record by
    ''' PKSEQ, then run one UPDATE per row. Because J01公集2 reads J5225, J5214, J5264 and J5333,
    ''' running this method first gives that method freshly computed values.
    ''' </summary>
    Public Function J0600B公集2() As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim dr2 As Odbc.OdbcDataReader = Nothing

        J0600B公集2 = False

        Dim wSQL As String
        wSQL = "select "
        wSQL &= " tb1.PKSEQ as tb1_PKSEQ"


        wSQL &= " from JISY07001C公 as tb1"

        wSQL &= ("  where tb1.NENDO =  '" & FiscalYear & "'  " & " and  " & "tb1.TCD =  " & PrefectureNumber.ToString & "  and  tb1.HCD = 999 ")

        Try

            dr = _database.ExecuteSql2(wSQL)
            If dr.HasRows = True Then

                Do Until dr.Read = False

                    wSQL = ("select ")
                    wSQL &= (" tb1.NENDO as tb1_NENDO")
                    wSQL &= (",tb1.TUKI as tb1_TUKI")
                    wSQL &= (",tb1.TCD as tb1_TCD")
                    wSQL &= (",tb1.HCD as tb1_HCD")
                    wSQL &= (",tb1.DIV as tb1_DIV")
                    wSQL &= (",tb1.CHKKEY as tb1_CHKKEY")
                    wSQL &= (",tb1.J5222 as tb1_J5222")
                    wSQL &= (",tb1.J5223 as tb1_J5223")
                    wSQL &= (",tb1.J5225 as tb1_J5225")
                    wSQL &= (",tb1.J5241 as tb1_J5241")
                    wSQL &= (",tb1.J5252 as tb1_J5252")
                    wSQL &= (",tb1.J5264 as tb1_J5264")
                    wSQL &= (",tb1.J5211 as tb1_J5211")
                    wSQL &= (",tb1.J5212 as tb1_J5212")
                    wSQL &= (",tb1.J5214 as tb1_J5214")
                    wSQL &= (",tb1.J5301 as tb1_J5301")
                    wSQL &= (",tb1.J5302 as tb1_J5302")
                    wSQL &= (",tb1.J5303 as tb1_J5303")
                    wSQL &= (",tb1.J5311 as tb1_J5311")
                    wSQL &= (",tb1.J5312 as tb1_J5312")
                    wSQL &= (",tb1.J5313 as tb1_J5313")
                    wSQL &= (",tb1.J5321 as tb1_J5321")
                    wSQL &= (",tb1.J5322 as tb1_J5322")
                    wSQL &= (",tb1.J5323 as tb1_J5323")
                    wSQL &= (",tb1.J5331 as tb1_J5331")
                    wSQL &= (",tb1.J5332 as tb1_J5332")
                    wSQL &= (",tb1.J5333 as tb1_J5333")
                    wSQL &= (",tb1.SEL as tb1_SEL")
                    wSQL &= (",tb1.CDATE as tb1_CDATE")

                    wSQL &= (" from JISY07001C公 as tb1")

                    wSQL += (" where PKSEQ = " & dr("tb1_PKSEQ") & ";")


                    dr2 = _database.ExecuteSql2(wSQL)
                    dr2.Read()

                    ' Converting a NULL column value to Decimal raises an exception. That ends the
                    ' method through the Catch, with a "J0600B公集2 " prefix on the message.
                    Dim wnJ5222 As Decimal = dr2("tb1_J5222")
                    Dim wnJ5223 As Decimal = dr2("tb1_J5223")
                    Dim wnJ5241 As Decimal = dr2("tb1_J5241")
                    Dim wnJ5252 As Decimal = dr2("tb1_J5252")
                    Dim wnJ5211 As Decimal = dr2("tb1_J5211")
                    Dim wnJ5212 As Decimal = dr2("tb1_J5212")
                    Dim wnJ5301 As Decimal = dr2("tb1_J5301")
                    Dim wnJ5302 As Decimal = dr2("tb1_J5302")
                    Dim wnJ5311 As Decimal = dr2("tb1_J5311")
                    Dim wnJ5312 As Decimal = dr2("tb1_J5312")
                    Dim wnJ5321 As Decimal = dr2("tb1_J5321")
                    Dim wnJ5322 As Decimal = dr2("tb1_J5322")
                    Dim wnJ5331 As Decimal = dr2("tb1_J5331")
                    Dim wnJ5332 As Decimal = dr2("tb1_J5332")

                    '法人数再調定(人)	31
                    wSQL = "UPDATE JISY07001C公 SET "
                    ' Example: J5222 = 50 and J5223 = 8 give J5225 = 42. Unlike the pairs in
                    ' J01公集2, no clamping to zero is applied, so this result can be negative.
                    wSQL &= " J5225 =  " & (wnJ5222 - wnJ5223)
                    '税額合計再調定(円)	32
                    wSQL &= ",J5264 =  " & (wnJ5241 + wnJ5252)
                    '把握分件数調定(件)	36
                    wSQL &= ",J5214 =  " & (wnJ5211 + wnJ5212)
                    '把握分税額調定(円)	48
                    wSQL &= ",J5303 =  " & (wnJ5301 + wnJ5302)
                    '把握分税額再調定(円)	52
                    wSQL &= ",J5313 =  " & (wnJ5311 + wnJ5312)
                    '把握分税額決算額(円)	56
                    wSQL &= ",J5323 =  " & (wnJ5321 + wnJ5322)
                    '把握分税額地財計上額(円)	60
                    wSQL &= ",J5333 =  " & (wnJ5331 + wnJ5332)

                    dr2.Dispose()

                    ' The WHERE clause is appended after dr2 is disposed, since only the outer
                    ' reader's PKSEQ is needed at this point.
                    wSQL += (" where PKSEQ = " & dr("tb1_PKSEQ") & ";")

                    _database.ExecuteSql(wSQL)

                Loop

            End If

            ' As in J01公集2, True is returned even when no row matched the outer query.
            J0600B公集2 = True
        Catch ex As Exception
            Throw New Exception("J0600B公集2 " & ex.Message, ex)
        Finally
            If dr2 IsNot Nothing Then dr2.Dispose()
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

End Class
