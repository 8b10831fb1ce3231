' Manages an ODBC connection and computes derived figures for rows of 様式032. A connection comes
' from the constructor that takes a database, from Open, or from the Database property. Open picks
' between OdbcDatabase and OdbcDatabase2 based on gBack, and Close uses the same flag to decide
' whether to dispose. The CalculateRevision functions are pure decimal formulas chosen by a code
' value, rounded through _commonHelper. 変032更 needs an open connection and PrefectureNumber,
' InsurerNumber and FiscalYear already set; it reads matching rows, derives their computed columns
' and writes each row back by PKSEQ.
Imports System.Data.Odbc

Partial Public Class ClsKousinC
    ''' <summary>
    ''' PrefectureNumber, InsurerNumber and FiscalYear are spliced into the WHERE clause of 変032更,
    ''' so set them before calling it.
    ''' </summary>
    Public PrefectureNumber As Integer
    Public InsurerNumber As Integer
    Public YearMonth, FiscalYear As Date
    Public Divisor As Integer ' 追加: 裏技('07/12/25)

    ''' <summary>
    ''' Supplies the Round routine that every calculation in this class passes its intermediate
    ''' values through.
    ''' </summary>
    Dim _commonHelper As New ClsCommon

    ''' <summary>
    ''' Replaces or exposes the connection object directly; setting it does not touch _isConnected
    ''' and does not call Connect.
    ''' </summary>
    Public Property Database() As OdbcDatabase
        Get
            Return _database
        End Get
        Set(ByVal Value As OdbcDatabase)
            _database = Value
        End Set
    End Property

    '----------------------------
    '　ローカル単価使用フラグ
    '----------------------------
    Public gBack As Boolean = False         'False=通常(使用しない)

    Dim _checkKey As String

    ''' <summary>
    ''' Set True when a database is handed to the constructor or Open succeeds, and back to False by
    ''' Close.
    ''' </summary>
    Private _isConnected As Boolean

    '===============================================
    '　使用するデータベース接続インスタンス作成処理
    '===============================================
    Public Sub New()
        ' This constructor connects nothing, so Open or the Database property must supply
        ' _database before any query or Close.
        _isConnected = False
    End Sub

    '---------------------------------------------------
    '　外部からデータベース接続インスタンスを受け取る場合
    '---------------------------------------------------
    Public Sub New(ByVal _db As OdbcDatabase)             'OdbcDatabase
        ' A supplied database is taken as already connected and Connect is not called on it. With
        ' Nothing, Open runs while gBack still has its initial False, so this path always builds a
        ' plain OdbcDatabase.
        If _db IsNot Nothing Then
            _database = _db
            _isConnected = True
        Else
            Open()
        End If
    End Sub

    '**存在するデータベースに接続する
    Public Function Open() As Boolean
        ' gBack must be set before calling Open: True creates OdbcDatabase2, otherwise
        ' OdbcDatabase. Either way the previous _database reference is overwritten.
        If gBack = True Then  '　ローカル単価使用の場合
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If
        Open = False
        Try
            _database.Connect()      'Dsnを指定せずフォルダ指定
            _isConnected = True
            Open = True
        Catch ex As Exception
            ' The catch rethrows with an 'Open ' prefix and keeps the original as the inner
            ' exception, so the method returns True or throws; the False set above is never
            ' returned.
            Throw New Exception("Open " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Same selection and error handling as the parameterless Open, but the DSN is passed through
    ''' to Connect.
    ''' </summary>
    Public Function Open(ByVal pDsn As String) As Boolean
        '( 通常
        If gBack = True Then  '　ローカル単価使用の場合
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If
        Open = False
        Try
            _database.Connect(pDsn)
            _isConnected = True
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try

    End Function

    Public Function Close() As Boolean
        Close = False
        Try
            _database.Disconnect()
            ' Disposal depends on gBack as it stands now, so changing gBack between Open and Close
            ' leaves a disposed or undisposed object that does not match the one Open created.
            ' Under gBack True the object is only disconnected.
            If gBack = False Then
                _database.Dispose()
            End If
            _isConnected = False
            Close = True
        Catch ex As Exception
            ' As in Open, a failure is rethrown with a 'Close ' prefix, so a False result is never
            ' returned.
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function


    Private Const Cn_DigitFormat As String = "0.000000000000000"

    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '
    '　変　Ｙ−１１１更　処理    追加及び見直し  2007/01/11
    '
    '-----------------------------------------------------------------------------------------------------------------------
    Public Function CalculateRevision111Remark1(
                                        ByVal gY0102 As Decimal, _
                                        ByVal gY0302 As Decimal _
                                    ) As Decimal

        ' When gY0102 is 1 or less, gY0302 values 1 and 2 become 2 and 3 and 4 become 4; for
        ' example gY0102=1 and gY0302=3 gives 4. Any other gY0302, or any gY0102 above 1, returns
        ' gY0302 unchanged, so gY0102=2 with gY0302=3 gives 3.
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1, 2
                    CalculateRevision111Remark1 = 2
                Case 3, 4
                    CalculateRevision111Remark1 = 4
                Case Else
                    CalculateRevision111Remark1 = gY0302
            End Select
        Else
            CalculateRevision111Remark1 = gY0302
        End If


    End Function

    Public Function CalculateRevision111Remark3(
                                        ByVal gY0304 As Decimal, _
                                        ByVal gY0307 As Decimal, _
                                        ByVal gY0310 As Decimal, _
                                        ByVal gY0312 As Decimal, _
                                        ByVal gY0314 As Decimal, _
                                        ByVal gY0316 As Decimal, _
                                        ByVal gY0318 As Decimal _
                                        ) As Decimal

        Dim w_Y0304 As Decimal
        Dim gKeika As Decimal

        w_Y0304 = gY0304
        ' Decimal selector compared by value: only 1 through 4 pick a formula, and anything else,
        ' including fractions such as 1.5, falls to Case Else and yields 0.
        Select Case w_Y0304
            Case 1
                ' Seven tenths of gY0316, minus gY0318 times gY0314, plus 113/1000 of gY0316. For
                ' example gY0316=1000, gY0318=2 and gY0314=50 give 700-100+113=713 before Round
                ' with ROUND_DOWN at 0 digits.
                CalculateRevision111Remark3 = _commonHelper.Round(((gY0316 * 7 / 10) - (gY0318 * gY0314) + (gY0316 * 113 / 1000)), 0, enmRoundType.ROUND_DOWN)
            Case 2
                CalculateRevision111Remark3 = _commonHelper.Round(((gY0316 * 7 / 10) - gY0318 + gY0312), 0, enmRoundType.ROUND_DOWN)
            Case 3
                ' The elapsed difference gY0307-gY0310 is the divisor in the formula below, so a
                ' zero difference returns 0 instead of raising a division-by-zero error.
                gKeika = gY0307 - gY0310
                If gKeika = 0 Then
                    CalculateRevision111Remark3 = 0
                Else
                    ' The per-unit factor ((diff*7/10)+gY0312)/diff is rounded to 11 digits first,
                    ' then multiplied by gY0316, less gY0318*gY0314. Example: gY0307=10, gY0310=4
                    ' and gY0312=1.8 give (4.2+1.8)/6=1; with gY0316=1000 and gY0318*gY0314=100
                    ' the result before the final round is 900.
                    CalculateRevision111Remark3 = _commonHelper.Round(
                    (gY0316 * (_commonHelper.Round((((((gY0307 - gY0310) * 7) / 10) + gY0312) / (gY0307 - gY0310)), 11, enmRoundType.ROUND_OFF))) - (gY0318 * gY0314), 0, enmRoundType.ROUND_DOWN)
                End If
            ' Same expression as case 2: seven tenths of gY0316, less gY0318, plus gY0312.
            Case 4
                '             (E)
                CalculateRevision111Remark3 = _commonHelper.Round(((gY0316 * 7 / 10) - gY0318 + gY0312), 0, enmRoundType.ROUND_DOWN)    'add 2023/04/30
            Case Else
                '             (E)
                CalculateRevision111Remark3 = 0    'add 2023/04/30
        End Select


    End Function


    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '
    '　変　Ｙ−１４２更　処理    追加及び見直し  2007/01/11
    '
    '-----------------------------------------------------------------------------------------------------------------------
    Public Function CalculateRevision142Remark1(
                                    ByVal gY0102 As Decimal, _
                                    ByVal gY0302 As Decimal _
                                    ) As Decimal
        '
        '1.2.2.備考1欄
        '

        If gY0102 <= 1 Then
            ' The mapping is identical to CalculateRevision111Remark1: 1 or 2 gives 2 and 3 or 4
            ' gives 4, only while gY0102 is 1 or less.
            Select Case gY0302
                Case 1, 2
                    CalculateRevision142Remark1 = 2
                Case 3, 4
                    CalculateRevision142Remark1 = 4
                Case Else
                    CalculateRevision142Remark1 = gY0302
            End Select
        Else
            CalculateRevision142Remark1 = gY0302
        End If


    End Function

    Public Function CalculateRevision142Remark3(
                                    ByVal gY0304 As Decimal, _
                                    ByVal gY0307 As Decimal, _
                                    ByVal gY0310 As Decimal, _
                                    ByVal gY0312 As Decimal, _
                                    ByVal gY0316 As Decimal _
                                    ) As Decimal

        Dim w_Y0304 As Decimal
        Dim gKeika As Decimal

        '1.2.2.備考3欄

        w_Y0304 = gY0304
        ' Same selector rules as the 111 version, but every formula uses eight tenths and nothing
        ' is subtracted.
        Select Case w_Y0304
            Case 1
                ' Eight tenths of gY0316 plus 104/1000 of it; gY0316=1000 gives 800+104=904 before
                ' Round with ROUND_DOWN at 0 digits.
                CalculateRevision142Remark3 = _commonHelper.Round(((gY0316 * 8 / 10) + (gY0316 * 104 / 1000)), 0, enmRoundType.ROUND_DOWN)
            Case 2
                CalculateRevision142Remark3 = _commonHelper.Round(((gY0316 * 8 / 10) + gY0312), 0, enmRoundType.ROUND_DOWN)
            Case 3
                gKeika = gY0307 - gY0310
                ' The elapsed difference is the divisor below, so a zero difference returns 0
                ' rather than dividing.
                If gKeika = 0 Then
                    CalculateRevision142Remark3 = 0
                Else
                    ' Same two-stage rounding as the 111 case 3 with factor 8/10 and no deduction.
                    ' Example: diff=5 and gY0312=1 give (4+1)/5=1, so gY0316=1000 yields 1000.
                    CalculateRevision142Remark3 = _commonHelper.Round(
                    gY0316 * (_commonHelper.Round((((((gY0307 - gY0310) * 8) / 10) + gY0312) / (gY0307 - gY0310)), 11, enmRoundType.ROUND_OFF)), 0, enmRoundType.ROUND_DOWN)
                End If
            Case 4
                CalculateRevision142Remark3 = _commonHelper.Round(((gY0316 * 8 / 10) + gY0312), 0, enmRoundType.ROUND_DOWN)
            Case Else
                CalculateRevision142Remark3 = 0 '2023/04/30
        End Select


    End Function

    ''' <summary>
    ''' Reads the 様式032 rows selected by gikbn1, recomputes their derived columns from the stored
    ''' inputs, and updates each row in place. Returns True when it finishes, including when no row
    ''' matches; any failure is rethrown with the method name prefixed.
    ''' </summary>
    Public Function 変032更(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        Dim f_年度 As Date
        Dim f_都道府県番号 As Decimal
        Dim f_保険者番号 As Decimal
        Dim f_A011 As Decimal
        Dim f_A012 As Decimal
        Dim f_A013 As Decimal
        Dim f_A014 As Decimal
        Dim f_A021 As Decimal
        Dim f_A022 As Decimal
        Dim f_A023 As Decimal
        Dim f_A024 As Decimal
        Dim f_A041 As Decimal
        Dim f_A042 As Decimal
        Dim f_A043 As Decimal
        Dim f_A044 As Decimal
        Dim f_A111 As Decimal
        Dim f_A112 As Decimal
        Dim f_A113 As Decimal
        Dim f_A114 As Decimal
        Dim f_A061 As Decimal
        Dim f_A062 As Decimal
        Dim f_A071 As Decimal
        Dim f_A072 As Decimal
        Dim f_A131 As Decimal
        Dim f_A132 As Decimal


        Dim w_A031 As Decimal
        Dim w_A032 As Decimal
        Dim w_A033 As Decimal
        Dim w_A034 As Decimal

        Dim w_A051 As Decimal
        Dim w_A052 As Decimal
        Dim w_A053 As Decimal
        Dim w_A054 As Decimal
        Dim w_A121 As Decimal
        Dim w_A122 As Decimal
        Dim w_A123 As Decimal
        Dim w_A124 As Decimal
        Dim w_A081 As Decimal
        Dim w_A082 As Decimal
        Dim w_A141 As Decimal
        Dim w_A142 As Decimal
        Dim w_A161 As Decimal
        Dim w_A171 As Decimal


        Dim K_Wk1 As Decimal
        Dim K_Wk2 As Decimal
        Dim K_Wk13 As Decimal
        Dim K_Wk14 As Decimal


        Dim K_A101 As Decimal
        Dim K_A102 As Decimal

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.年度 as tb1_年度"
        strSQL = strSQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL = strSQL & ",tb1.保険者番号 as tb1_保険者番号"
        strSQL = strSQL & ",tb1.A011 as tb1_A011"
        strSQL = strSQL & ",tb1.A012 as tb1_A012"
        strSQL = strSQL & ",tb1.A013 as tb1_A013"
        strSQL = strSQL & ",tb1.A014 as tb1_A014"
        strSQL = strSQL & ",tb1.A021 as tb1_A021"
        strSQL = strSQL & ",tb1.A022 as tb1_A022"
        strSQL = strSQL & ",tb1.A023 as tb1_A023"
        strSQL = strSQL & ",tb1.A024 as tb1_A024"
        strSQL = strSQL & ",tb1.A031 as tb1_A031"
        strSQL = strSQL & ",tb1.A032 as tb1_A032"
        strSQL = strSQL & ",tb1.A033 as tb1_A033"
        strSQL = strSQL & ",tb1.A034 as tb1_A034"
        strSQL = strSQL & ",tb1.A041 as tb1_A041"
        strSQL = strSQL & ",tb1.A042 as tb1_A042"
        strSQL = strSQL & ",tb1.A043 as tb1_A043"
        strSQL = strSQL & ",tb1.A044 as tb1_A044"
        strSQL = strSQL & ",tb1.A111 as tb1_A111"
        strSQL = strSQL & ",tb1.A112 as tb1_A112"
        strSQL = strSQL & ",tb1.A113 as tb1_A113"
        strSQL = strSQL & ",tb1.A114 as tb1_A114"
        strSQL = strSQL & ",tb1.A051 as tb1_A051"
        strSQL = strSQL & ",tb1.A052 as tb1_A052"
        strSQL = strSQL & ",tb1.A053 as tb1_A053"
        strSQL = strSQL & ",tb1.A054 as tb1_A054"
        strSQL = strSQL & ",tb1.A121 as tb1_A121"
        strSQL = strSQL & ",tb1.A122 as tb1_A122"
        strSQL = strSQL & ",tb1.A123 as tb1_A123"
        strSQL = strSQL & ",tb1.A124 as tb1_A124"
        strSQL = strSQL & ",tb1.A061 as tb1_A061"
        strSQL = strSQL & ",tb1.A062 as tb1_A062"
        strSQL = strSQL & ",tb1.A071 as tb1_A071"
        strSQL = strSQL & ",tb1.A072 as tb1_A072"
        strSQL = strSQL & ",tb1.A131 as tb1_A131"
        strSQL = strSQL & ",tb1.A132 as tb1_A132"
        strSQL = strSQL & ",tb1.A081 as tb1_A081"
        strSQL = strSQL & ",tb1.A082 as tb1_A082"
        strSQL = strSQL & ",tb1.A101 as tb1_A101"
        strSQL = strSQL & ",tb1.A102 as tb1_A102"
        strSQL = strSQL & ",tb1.A141 as tb1_A141"
        strSQL = strSQL & ",tb1.A142 as tb1_A142"
        strSQL = strSQL & ",tb1.A151 as tb1_A151"
        strSQL = strSQL & ",tb1.A152 as tb1_A152"
        strSQL = strSQL & ",tb1.A161 as tb1_A161"
        strSQL = strSQL & ",tb1.A171 as tb1_A171"
        strSQL = strSQL & ",tb1.A091 as tb1_A091"
        strSQL = strSQL & ",tb1.入力フラグ as tb1_入力フラグ"
        strSQL = strSQL & ",tb1.省令8条 as tb1_省令8条"

        strSQL = strSQL & " from 様式032 as tb1"
        ' gikbn1 is compared inside the SQL itself: 0 keeps only the row for InsurerNumber, 1
        ' keeps every insurer whose 保険者マスタ row matched on TCD/HCD has SEL = 1, and any other value
        ' satisfies neither branch, so no rows are read. FiscalYear is inserted through its
        ' default string conversion.
        strSQL = strSQL & "  where tb1.年度 =  '" & FiscalYear & "' " _
            & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
            & " and " _
            & " (" _
            & "( " & gikbn1.ToString & " = 0 " _
            & " and " _
            & " tb1.保険者番号 =  " & InsurerNumber.ToString() & ")" _
            & " or " _
            & " ( " & gikbn1.ToString & "= 1 " _
            & " and  " _
            & " (select SEL from 保険者マスタ where " _
            & " TCD = tb1.都道府県番号 " _
            & " and " _
            & " HCD = tb1.保険者番号)  = 1)" _
            & ") "


        Try

            ' Each row's UPDATE is executed on the same _database while this reader is still open
            ' and being read.
            dr = _database.ExecuteSql2(strSQL)         'SQL文実行

            If dr.HasRows Then
                While (dr.Read)

                    ' Every column is converted to Date or Decimal directly, so a NULL in any of
                    ' them fails the conversion and ends the run through the wrapped exception.
                    f_年度 = dr("tb1_年度")
                    f_都道府県番号 = dr("tb1_都道府県番号")
                    f_保険者番号 = dr("tb1_保険者番号")
                    f_A011 = dr("tb1_A011")
                    f_A012 = dr("tb1_A012")
                    f_A013 = dr("tb1_A013")
                    f_A014 = dr("tb1_A014")
                    f_A021 = dr("tb1_A021")
                    f_A022 = dr("tb1_A022")
                    f_A023 = dr("tb1_A023")
                    f_A024 = dr("tb1_A024")
                    f_A041 = dr("tb1_A041")
                    f_A042 = dr("tb1_A042")
                    f_A043 = dr("tb1_A043")
                    f_A044 = dr("tb1_A044")
                    f_A111 = dr("tb1_A111")
                    f_A112 = dr("tb1_A112")
                    f_A113 = dr("tb1_A113")
                    f_A114 = dr("tb1_A114")
                    f_A061 = dr("tb1_A061")
                    f_A062 = dr("tb1_A062")
                    f_A071 = dr("tb1_A071")
                    f_A072 = dr("tb1_A072")
                    f_A131 = dr("tb1_A131")
                    f_A132 = dr("tb1_A132")


                    ' Each A03x is A02x divided by A01x, rounded with ROUND_OFF at 0 digits and
                    ' forced to 0 when A01x is 0. For example A021=1500 and A011=4 give 375.
                    If f_A011 = 0 Then
                        w_A031 = 0
                    Else
                        w_A031 = _commonHelper.Round(f_A021 / f_A011, 0, enmRoundType.ROUND_OFF)
                    End If


                    If f_A012 = 0 Then
                        w_A032 = 0
                    Else
                        w_A032 = _commonHelper.Round(f_A022 / f_A012, 0, enmRoundType.ROUND_OFF)
                    End If


                    If f_A013 = 0 Then
                        w_A033 = 0
                    Else
                        w_A033 = _commonHelper.Round(f_A023 / f_A013, 0, enmRoundType.ROUND_OFF)
                    End If


                    If f_A014 = 0 Then
                        w_A034 = 0
                    Else
                        w_A034 = _commonHelper.Round(f_A024 / f_A014, 0, enmRoundType.ROUND_OFF)
                    End If

                    ' A05x and A12x reuse those A03x results as multipliers of A04x and A11x
                    ' respectively, so the divisions must happen first.
                    w_A051 = w_A031 * f_A041
                    w_A052 = w_A032 * f_A042
                    w_A053 = w_A033 * f_A043
                    w_A054 = w_A034 * f_A044

                    w_A121 = w_A031 * f_A111
                    w_A122 = w_A032 * f_A112
                    w_A123 = w_A033 * f_A113
                    w_A124 = w_A034 * f_A114
                    ' The first two columns feed A081 and the last two feed A082, each reduced by
                    ' its matching A06x and A07x deductions. A141/A142 below follow the same split
                    ' using A13x.
                    w_A081 = w_A051 + w_A052 - f_A061 - f_A071
                    w_A082 = w_A053 + w_A054 - f_A062 - f_A072

                    ' The first total is weighted 3/12 and the second 9/12, then divided by 1000
                    ' and rounded. Example: A081=4,000,000 gives 1000, and A082=2,000,000 gives
                    ' 1500.
                    K_Wk1 = _commonHelper.Round(((w_A081 * 3 / 12) / 1000), 0, enmRoundType.ROUND_OFF)
                    K_Wk2 = _commonHelper.Round(((w_A082 * 9 / 12) / 1000), 0, enmRoundType.ROUND_OFF)

                    w_A141 = w_A121 + w_A122 - f_A131
                    w_A142 = w_A123 + w_A124 - f_A132

                    K_Wk13 = _commonHelper.Round(((w_A141 * 3 / 12) / 1000), 0, enmRoundType.ROUND_OFF)
                    K_Wk14 = _commonHelper.Round(((w_A142 * 9 / 12) / 1000), 0, enmRoundType.ROUND_OFF)

                    ' With the example above, A161 is 1000+1500=2500.
                    w_A161 = K_Wk1 + K_Wk2
                    w_A171 = K_Wk13 + K_Wk14

                    ' Negative combined totals are clamped to 0 for A161 and A171; the separate
                    ' parts are not clamped.
                    If w_A161 < 0 Then
                        K_A101 = 0
                    Else
                        K_A101 = w_A161
                    End If

                    If w_A171 < 0 Then
                        K_A102 = 0
                    Else
                        K_A102 = w_A171
                    End If


                    strSQL = "UPDATE 様式032 SET "

                    strSQL = strSQL & " A031 =  " & w_A031 & ""
                    strSQL = strSQL & ",A032 =  " & w_A032 & ""
                    strSQL = strSQL & ",A033 =  " & w_A033 & ""
                    strSQL = strSQL & ",A034 =  " & w_A034 & ""
                    strSQL = strSQL & ",A051 =  " & w_A051 & ""
                    strSQL = strSQL & ",A052 =  " & w_A052 & ""
                    strSQL = strSQL & ",A053 =  " & w_A053 & ""
                    strSQL = strSQL & ",A054 =  " & w_A054 & ""
                    strSQL = strSQL & ",A121 =  " & w_A121 & ""
                    strSQL = strSQL & ",A122 =  " & w_A122 & ""
                    strSQL = strSQL & ",A123 =  " & w_A123 & ""
                    strSQL = strSQL & ",A124 =  " & w_A124 & ""
                    strSQL = strSQL & ",A081 =  " & w_A081 & ""
                    strSQL = strSQL & ",A082 =  " & w_A082 & ""
                    ' A101/A102 and A151/A152 receive the unclamped parts, while A161/A171 receive
                    ' the clamped totals.
                    strSQL = strSQL & ",A101 =  " & K_Wk1 & ""
                    strSQL = strSQL & ",A102 =  " & K_Wk2 & ""
                    strSQL = strSQL & ",A141 =  " & w_A141 & ""
                    strSQL = strSQL & ",A142 =  " & w_A142 & ""
                    strSQL = strSQL & ",A151 =  " & K_Wk13 & ""
                    strSQL = strSQL & ",A152 =  " & K_Wk14 & ""
                    strSQL = strSQL & ",A161 =  " & K_A101 & ""
                    strSQL = strSQL & ",A171 =  " & K_A102 & ""
                    ' Rows whose 入力フラグ is 1 keep their stored A091. Any other row gets
                    ' K_A101+K_A102, which is already non-negative because both parts were
                    ' clamped.
                    strSQL += ",A091 =  " & If(dr("tb1_入力フラグ") <> 1, If(K_A101 + K_A102 < 0, 0, K_A101 + K_A102), dr("tb1_A091"))



                    ' The text returned by Refer for this row's year, prefecture and insurer has
                    ' its single quotes doubled before it is embedded as a quoted literal.
                    strSQL = strSQL & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & f_年度 & "' And TCD = " & f_都道府県番号 & " And HCD = " & f_保険者番号, ""), "'", "''") & "'"
                    ' Each UPDATE targets exactly the row just read, by its PKSEQ, and is executed
                    ' immediately rather than batched.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)     'SQL文実行

                End While
            End If

            ' True is returned even when the query matched nothing, so a caller cannot tell an
            ' empty run from a full one.
            Return (True)

        Catch ex As Exception
            Throw New Exception("変032更 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw, and it is still Nothing
            ' if ExecuteSql2 itself failed.
            If dr IsNot Nothing Then
                dr.Dispose()          'データリーダー破棄
            End If
        End Try

    End Function


End Class
