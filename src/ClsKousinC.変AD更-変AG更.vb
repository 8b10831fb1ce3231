' Recalculates derived columns of 様式AD, 様式AE and 様式AG rows for the current FiscalYear and
' PrefectureNumber, then writes them back with one UPDATE per row keyed by PKSEQ. Each public
' method builds the same row filter from gikbn1, reads the matching rows through
' _database.ExecuteSql2, and derives values from the row plus lookups made with Refer2 and Refer.
' It then issues the UPDATE through _database.ExecuteSql while its reader is still open. 変AE更
' hands its A054 choice to 変AE更_A054計算. Each method writes only its own table and shares only the
' class's FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper.
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    '****************************************************************************************************************
    '* TITLE       : 集計　
    '* PROGRAM NAME: 変AD更(gikbn1)
    '* MEMO     : 変AD処理
    '****************************************************************************************************************
    Public Function 変AD更(ByVal gikbn1 As Integer) As Boolean
        ' The reader is disposed in the Finally block, so it is released whether the loop ends
        ' normally or throws.
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after every row has been updated; because every failure is rethrown,
        ' the method either returns True or throws, and zero matching rows still gives True.
        Dim f_新規 As Boolean = False

        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        strSQL += ",tb1.AD011 as tb1_AD011"
        strSQL += ",tb1.AD021 as tb1_AD021"
        strSQL += ",tb1.AD022 as tb1_AD022"
        strSQL += ",tb1.AD023 as tb1_AD023"
        strSQL += ",tb1.AD032 as tb1_AD032"
        strSQL += ",tb1.AD042 as tb1_AD042"
        strSQL += ",tb1.AD052 as tb1_AD052"
        strSQL += ",tb1.AD062 as tb1_AD062"
        strSQL += ",tb1.AD072 as tb1_AD072"
        strSQL += ",tb1.AD081 as tb1_AD081"
        strSQL += ",tb1.AD092 as tb1_AD092"
        strSQL += ",tb1.AD102 as tb1_AD102"
        strSQL += ",tb1.AD112 as tb1_AD112"
        strSQL += ",tb1.AD122 as tb1_AD122"
        strSQL += ",tb1.AD131 as tb1_AD131"
        strSQL += ",tb1.AD132 as tb1_AD132"
        strSQL += ",tb1.省令8条 as tb1_省令8条"
        strSQL += ",tb1.AD031 as tb1_AD031"
        strSQL += ",tb1.AD041 as tb1_AD041"
        strSQL += ",tb1.AD051 as tb1_AD051"
        strSQL += ",tb1.AD061 as tb1_AD061"
        strSQL += ",tb1.AD071 as tb1_AD071"
        strSQL += ",tb1.AD091 as tb1_AD091"
        strSQL += ",tb1.AD101 as tb1_AD101"
        strSQL += ",tb1.AD111 as tb1_AD111"
        strSQL += ",tb1.AD121 as tb1_AD121"
        strSQL += " from 様式AD as tb1"
        ' With gikbn1 = 0 only the row for the current InsurerNumber matches; with gikbn1 = 1
        ' every insurer in the prefecture whose 保険者マスタ SEL is 1 matches; any other gikbn1 value
        ' makes both branches false, so no rows are read and nothing is updated.
        strSQL += "  where tb1.年度 =  '" & FiscalYear & "' " _
                    & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
                    & "  and  (( " & gikbn1.ToString & " = 0 " _
                    & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
                    & "  or " _
                    & " ( " & gikbn1.ToString & "= 1 " _
                    & " and  " _
                    & " (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.都道府県番号 " _
                    & " and " _
                    & " HCD = tb1.保険者番号)" _
                    & "  = 1)) "
        Try

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                Do While dr.Read
                    ' The year is read as a Date and concatenated back into each lookup's filter,
                    ' so the text it produces must match how 年度 and NENDO compare in those tables.
                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' These amount columns are converted straight from the reader with no DBNull
                    ' check, unlike the text columns further down.
                    Dim tb1_AD032 As Decimal = dr("tb1_AD032")
                    Dim tb1_AD042 As Decimal = dr("tb1_AD042")
                    Dim tb1_AD052 As Decimal = dr("tb1_AD052")
                    Dim tb1_AD062 As Decimal = dr("tb1_AD062")
                    Dim tb1_AD072 As Decimal = dr("tb1_AD072")
                    Dim tb1_AD092 As Decimal = dr("tb1_AD092")
                    Dim tb1_AD102 As Decimal = dr("tb1_AD102")
                    Dim tb1_AD112 As Decimal = dr("tb1_AD112")
                    Dim tb1_AD122 As Decimal = dr("tb1_AD122")
                    ' The border code is looked up with Refer2 in 様式X1 column X024 for this row's
                    ' year, prefecture and insurer; it is reused for the table lookup and stored
                    ' in AD011.
                    Dim wボーダーコード = Refer2("様式X1", "X024", "年度 = '" & tb1_年度 & "' " _
                                            & "And 都道府県番号 = " & tb1_都道府県番号 & " " _
                                            & "And 保険者番号 = " & tb1_保険者番号, ""
                                            )
                    ' Sums five amount columns and scales them to thousands, rounded to a whole
                    ' number; for example, a total of 3,500,000 gives 3500.
                    Dim AD08 = _commonHelper.Round((tb1_AD032 + tb1_AD042 + tb1_AD052 + tb1_AD062 + tb1_AD072) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Same scaling for the four other amount columns; this value is written to
                    ' AD131 unchanged.
                    Dim AD13c = _commonHelper.Round((tb1_AD092 + tb1_AD102 + tb1_AD112 + tb1_AD122) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim AD13j As Decimal
                    ' The 様式ADTBL01 lookup runs only when AD13c is positive, finding the band
                    ' whose SH to EH range holds the border code for this year; otherwise the
                    ' limit is 0.
                    If AD13c > 0 Then
                        AD13j = Refer2("様式ADTBL01", "TBL01", wボーダーコード & " >= SH " _
                                        & "And " & wボーダーコード & " <= EH " _
                                        & "And NENDO = '" & tb1_年度 & "'", ""
                                        )
                    Else
                        AD13j = 0
                    End If
                    Dim wDV02 As Decimal
                    ' Caps the thousands total at 3000, so AD08 = 3500 gives 3000, while AD08 =
                    ' 1200 stays 1200.
                    wDV02 = If(AD08 >= 3000, 3000, AD08)

                    Dim wAD13 As Decimal
                    ' Takes the smaller of the computed amount and its table limit; AD13c = 500
                    ' with AD13j = 300 gives 300.
                    wAD13 = If(AD13c >= AD13j, AD13j, AD13c)
                    Dim wAD03 As String
                    Dim wAD04 As String
                    Dim wAD05 As String
                    Dim wAD06 As String
                    Dim wAD07 As String
                    Dim wAD09 As String
                    Dim wAD10 As String
                    Dim wAD11 As String
                    Dim wAD12 As String
                    ' NULL text columns become empty strings here, so after the UPDATE they hold
                    ' '' instead of NULL.
                    wAD03 = If(IsDBNull(dr("tb1_AD031")), "", dr("tb1_AD031"))
                    wAD04 = If(IsDBNull(dr("tb1_AD041")), "", dr("tb1_AD041"))
                    wAD05 = If(IsDBNull(dr("tb1_AD051")), "", dr("tb1_AD051"))
                    wAD06 = If(IsDBNull(dr("tb1_AD061")), "", dr("tb1_AD061"))
                    wAD07 = If(IsDBNull(dr("tb1_AD071")), "", dr("tb1_AD071"))
                    wAD09 = If(IsDBNull(dr("tb1_AD091")), "", dr("tb1_AD091"))
                    wAD10 = If(IsDBNull(dr("tb1_AD101")), "", dr("tb1_AD101"))
                    wAD11 = If(IsDBNull(dr("tb1_AD111")), "", dr("tb1_AD111"))
                    wAD12 = If(IsDBNull(dr("tb1_AD121")), "", dr("tb1_AD121"))
                    strSQL = "UPDATE 様式AD SET "
                    ' The border code goes into the statement unquoted, so AD011 receives it as a
                    ' numeric literal.
                    strSQL += " AD011 =  " & wボーダーコード
                    strSQL += ",AD021 =  " & wDV02
                    strSQL += ",AD022 =  " & wAD13
                    ' AD023 is the sum of both capped parts; wDV02 = 3000 and wAD13 = 300 give
                    ' 3300.
                    strSQL += ",AD023 =  " & (wDV02 + wAD13)
                    strSQL += ",AD081 =  " & AD08
                    strSQL += ",AD131 =  " & AD13c
                    strSQL += ",AD132 =  " & AD13j
                    ' The 省令8条 text comes from column 変更 of 算定省令 for the same year and codes; its
                    ' single quotes are doubled so it stays inside the quoted SQL literal.
                    strSQL += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' " _
                              & "And TCD = " & tb1_都道府県番号 & " " _
                              & "And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    strSQL += ",AD031 = '" & Replace(wAD03, "'", "''") & "'"
                    strSQL += ",AD041 = '" & Replace(wAD04, "'", "''") & "'"
                    strSQL += ",AD051 = '" & Replace(wAD05, "'", "''") & "'"
                    strSQL += ",AD061 = '" & Replace(wAD06, "'", "''") & "'"
                    strSQL += ",AD071 = '" & Replace(wAD07, "'", "''") & "'"
                    strSQL += ",AD091 = '" & Replace(wAD09, "'", "''") & "'"
                    strSQL += ",AD101 = '" & Replace(wAD10, "'", "''") & "'"
                    strSQL += ",AD111 = '" & Replace(wAD11, "'", "''") & "'"
                    strSQL += ",AD121 = '" & Replace(wAD12, "'", "''") & "'"

                    ' PKSEQ from the row just read ties the UPDATE to that single record.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)

                Loop
            End If
            f_新規 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can tell which of the three passes failed.
            Throw New Exception("変AD更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return f_新規
    End Function


    '****************************************************************************************************************
    '* TITLE       : 集計　
    '* PROGRAM NAME: 変AE更(gikbn1)
    '* MEMO     : 変AE処理
    '****************************************************************************************************************
    Public Function 変AE更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim f_新規 As Boolean = False

        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        strSQL += ",tb1.A021 as tb1_A021"
        strSQL += ",tb1.A022 as tb1_A022"
        strSQL += ",tb1.A023 as tb1_A023"
        strSQL += ",tb1.A024 as tb1_A024"
        strSQL += ",tb1.A025 as tb1_A025"
        strSQL += ",tb1.A031 as tb1_A031"
        strSQL += ",tb1.A041 as tb1_A041"
        strSQL += ",tb1.A051 as tb1_A051"
        strSQL += ",tb1.A052 as tb1_A052"
        strSQL += ",tb1.A053 as tb1_A053"
        strSQL += ",tb1.A054 as tb1_A054"
        strSQL += ",tb1.入力フラグ as tb1_入力フラグ"
        strSQL += ",tb1.省令8条 as tb1_省令8条"
        strSQL += " from 様式AE as tb1"
        ' Uses the same gikbn1 filter as 変AD更: 0 selects the current insurer, 1 selects insurers
        ' flagged SEL = 1, anything else selects nothing.
        strSQL += "  where tb1.年度 =  '" & FiscalYear & "' " _
                    & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
                    & "  and  (( " & gikbn1.ToString & " = 0 " _
                    & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
                    & "  or " _
                    & " ( " & gikbn1.ToString & "= 1 " _
                    & " and  " _
                    & " (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.都道府県番号 " _
                    & " and " _
                    & " HCD = tb1.保険者番号)" _
                    & "  = 1)) "
        Try

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                Do While dr.Read
                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim tb1_A022 As Decimal = dr("tb1_A022")
                    Dim tb1_A023 As Decimal = dr("tb1_A023")
                    Dim tb1_A025 As Decimal = dr("tb1_A025")
                    Dim tb1_A021 As Decimal = dr("tb1_A021")
                    ' A024 is (A022 - A023) per 1000 of A021, rounded; A022 = 5000, A023 = 2000
                    ' and A021 = 600 give 3,000,000 / 600 = 5000, and A021 = 0 yields 0 so no
                    ' division by zero is attempted.
                    Dim AE07 = If(tb1_A021 = 0, 0, _commonHelper.Round((tb1_A022 - tb1_A023) * 1000 / tb1_A021, 0, enmRoundType.ROUND_OFF))
                    Dim tb1_A041 As Decimal = dr("tb1_A041")
                    Dim tb1_A051 As Decimal = dr("tb1_A051")
                    Dim tb1_A052 As Decimal = dr("tb1_A052")
                    Dim tb1_A053 As Decimal = dr("tb1_A053")
                    ' A054 is chosen from A051, A052 and A053 by 変AE更_A054計算 and is also the basis
                    ' for the computed A031 below.
                    Dim wAE10 As Decimal = 変AE更_A054計算(tb1_A051, tb1_A052, tb1_A053)

                    strSQL = "UPDATE 様式AE SET "
                    strSQL += " A024 =  " & AE07
                    ' When 入力フラグ is 1 the existing A031 is written back unchanged; otherwise A031
                    ' becomes 40 percent of wAE10, rounded (wAE10 = 250 gives 100), but only if
                    ' A041 is positive, A024 is below A025 and wAE10 is positive, else 0.
                    strSQL += ",A031 =  " & If(dr("tb1_入力フラグ") <> 1, If(tb1_A041 > 0 And AE07 < tb1_A025 And wAE10 > 0, _commonHelper.Round(wAE10 * 4 / 10, 0, enmRoundType.ROUND_OFF), 0), dr("tb1_A031"))
                    strSQL += ",A054 =  " & wAE10
                    strSQL += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' " _
                              & "And TCD = " & tb1_都道府県番号 & " " _
                              & "And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"

                    ' Each UPDATE targets only the record whose PKSEQ the reader is positioned on.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)

                Loop
            End If
            f_新規 = True
        Catch ex As Exception
            ' Wraps the failure with this method's name while keeping the original as
            ' InnerException.
            Throw New Exception("変AE更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return f_新規
    End Function


    ''' <summary>
    ''' Returns A053 when it is positive and either A051 or A052 is positive; otherwise returns A052
    ''' when A053 is not positive and both A051 and A052 are positive; every other combination
    ''' returns 0. Examples: (1, 0, 7) gives 7, (0, 0, 7) gives 0, (3, 5, 0) gives 5, (0, 5, 0)
    ''' gives 0.
    ''' </summary>
    Public Function 変AE更_A054計算(gA051 As Decimal, gA052 As Decimal, gA053 As Decimal) As Decimal
        Dim wReturn As Decimal

        ' A positive A053 takes priority over A052, but only when at least one of the other two
        ' inputs is positive.
        If gA053 > 0 Then
            If gA051 > 0 Or gA052 > 0 Then
                wReturn = gA053
            Else
                ' Assigning Nothing to a Decimal stores 0, so this branch returns 0.
                wReturn = Nothing
            End If
        Else
            ' Without a positive A053, A052 is returned only when both A052 and A051 are positive.
            If gA052 > 0 Then
                If gA051 > 0 Then
                    wReturn = gA052
                Else
                    wReturn = Nothing
                End If
            Else
                wReturn = Nothing
            End If
        End If

        Return wReturn
    End Function


    '****************************************************************************************************************
    '* TITLE       : 集計　
    '* PROGRAM NAME: 変AG更(gikbn1)
    '* MEMO     : 変AG処理
    '****************************************************************************************************************
    Public Function 変AG更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim f_新規 As Boolean = False

        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        strSQL += ",tb1.A011 as tb1_A011"
        strSQL += ",tb1.A021 as tb1_A021"
        strSQL += ",tb1.A022 as tb1_A022"
        strSQL += ",tb1.A023 as tb1_A023"
        strSQL += ",tb1.A032 as tb1_A032"
        strSQL += ",tb1.A042 as tb1_A042"
        strSQL += ",tb1.A052 as tb1_A052"
        strSQL += ",tb1.A062 as tb1_A062"
        strSQL += ",tb1.A072 as tb1_A072"
        strSQL += ",tb1.A082 as tb1_A082"
        strSQL += ",tb1.省令8条 as tb1_省令8条"
        strSQL += ",tb1.A031 as tb1_A031"
        strSQL += ",tb1.A041 as tb1_A041"
        strSQL += ",tb1.A051 as tb1_A051"
        strSQL += ",tb1.A061 as tb1_A061"
        strSQL += ",tb1.A071 as tb1_A071"
        strSQL += ",tb1.A081 as tb1_A081"
        strSQL += " from 様式AG as tb1"
        ' Same gikbn1 row filter as the other two passes, applied to 様式AG.
        strSQL += "  where tb1.年度 =  '" & FiscalYear & "' " _
                    & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
                    & "  and  (( " & gikbn1.ToString & " = 0 " _
                    & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
                    & "  or " _
                    & " ( " & gikbn1.ToString & "= 1 " _
                    & " and  " _
                    & " (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.都道府県番号 " _
                    & " and " _
                    & " HCD = tb1.保険者番号)" _
                    & "  = 1)) "
        Try

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                Do While dr.Read
                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim tb1_A032 As Decimal = dr("tb1_A032")
                    Dim tb1_A042 As Decimal = dr("tb1_A042")
                    Dim tb1_A052 As Decimal = dr("tb1_A052")
                    Dim tb1_A062 As Decimal = dr("tb1_A062")
                    Dim tb1_A072 As Decimal = dr("tb1_A072")
                    Dim tb1_A082 As Decimal = dr("tb1_A082")
                    ' The border code comes from 様式X1 column X024 for this row, as in 変AD更, and is
                    ' stored in A011.
                    Dim wボーダーコード = Refer2("様式X1", "X024", "年度 = '" & tb1_年度 & "' " _
                                            & "And 都道府県番号 = " & tb1_都道府県番号 & " " _
                                            & "And 保険者番号 = " & tb1_保険者番号, ""
                                            )

                    ' Sums six amount columns and scales them to thousands as a whole number; a
                    ' total of 2,400,000 gives 2400.
                    Dim AG08 = _commonHelper.Round((tb1_A032 + tb1_A042 + tb1_A052 + tb1_A062 + tb1_A072 + tb1_A082) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The 様式AGTBL01 limit for the band holding the border code is looked up only
                    ' when AG08 is positive; otherwise AG13 is 0.
                    Dim AG13 As Decimal = If(AG08 > 0, Refer2("様式AGTBL01", "TBL01", wボーダーコード & " >= SH " _
                                        & "And " & wボーダーコード & " <= EH " _
                                        & "And NENDO = '" & tb1_年度 & "'", ""
                                        ), 0)
                    ' NULL text columns are turned into empty strings, so the UPDATE writes ''
                    ' where the row had NULL.
                    Dim wAG03 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    Dim wAG04 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim wAG05 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    Dim wAG06 As String = If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061"))
                    Dim wAG07 As String = If(IsDBNull(dr("tb1_A071")), "", dr("tb1_A071"))
                    Dim wAG08Y As String = If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081"))

                    strSQL = "UPDATE 様式AG SET "
                    strSQL += " A011 =  " & wボーダーコード
                    strSQL += ",A021 =  " & AG08
                    strSQL += ",A022 =  " & AG13
                    ' A023 takes the smaller of the total and its limit; AG08 = 2400 with AG13 =
                    ' 1800 gives 1800.
                    strSQL += ",A023 =  " & If(AG08 >= AG13, AG13, AG08)
                    strSQL += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' " _
                              & "And TCD = " & tb1_都道府県番号 & " " _
                              & "And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    strSQL += ",A031 = '" & Replace(wAG03, "'", "''") & "'"
                    strSQL += ",A041 = '" & Replace(wAG04, "'", "''") & "'"
                    strSQL += ",A051 = '" & Replace(wAG05, "'", "''") & "'"
                    strSQL += ",A061 = '" & Replace(wAG06, "'", "''") & "'"
                    strSQL += ",A071 = '" & Replace(wAG07, "'", "''") & "'"
                    strSQL += ",A081 = '" & Replace(wAG08Y, "'", "''") & "'"

                    ' The key from the current reader row limits the UPDATE to that one record.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)

                Loop
            End If
            f_新規 = True
        Catch ex As Exception
            ' Wraps the failure with this method's name and keeps the original exception inside.
            Throw New Exception("変AG更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return f_新規
    End Function


End Class
