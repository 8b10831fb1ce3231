' Recalculates derived amounts on the 様式OF and 様式T rows for the current FiscalYear and
' PrefectureNumber and writes them back one row at a time. Each function runs one filtered select
' and reads the rows with an OdbcDataReader. For each row it pulls extra figures through Refer2
' and Refer, keyed on that row's year, prefecture and insurer, then issues one UPDATE keyed on
' PKSEQ. gikbn1 sets the scope: 0 limits the work to InsurerNumber, and 1 covers every insurer
' whose 保険者マスタ SEL is 1. Option Strict Off is what lets the reader's Object values be added,
' compared and assigned to Decimal without explicit casts.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinC

#Region "変0"
    ''' <summary>
    ''' Returns True once every selected 様式OF row has been updated. Any failure is rethrown with the
    ''' function name prefixed, so False is never actually returned.
    ''' </summary>
    Public Function 変0F更(gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim RetBln As Boolean = False
        Dim wSQL As String
        Dim dbSQL As String
        Dim wｗkNENDO As Date
        Dim wTCD As Decimal
        Dim wHCD As Decimal
        Dim wF011 As Decimal
        Dim wX024 As Decimal
        Dim wF022 As Decimal
        Dim wｗ保険料率 As Decimal
        Dim wO031 As Decimal
        Dim wO031_1 As Decimal
        Dim wO041 As Decimal
        Dim wO042_1 As Decimal
        Dim wO051 As Decimal
        Dim wO052_1 As Decimal
        Dim wO035 As Decimal
        Dim wO045 As Decimal
        Dim wO055 As Decimal
        Dim wO090 As Decimal
        Dim wO091 As Decimal
        Dim wO093 As Decimal
        Dim wO094 As Decimal
        Dim wO095 As Decimal
        Dim wO100 As Decimal
        Dim wO101 As Decimal
        Dim wO102 As Decimal
        ' The wｗ strings hold text columns that are written back unchanged, except that DBNull
        ' becomes an empty string.
        Dim wｗF011 As String
        Dim wｗF013 As String
        Dim wｗF015 As String
        Dim wｗF017 As String
        Dim wｗO031 As String
        Dim wｗO032 As String
        Dim wｗO041 As String
        Dim wｗO042 As String
        Dim wｗO051 As String
        Dim wｗO052 As String
        Dim wｗO073 As String
        Dim wｗO074 As String
        Dim wO092 As Decimal
        Dim wO103 As Decimal

        Try
            dbSQL = "select "
            dbSQL &= " tb1.PKSEQ as tb1_PKSEQ"
            dbSQL &= ",tb1.年度 as tb1_年度"
            dbSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
            dbSQL &= ",tb1.保険者番号 as tb1_保険者番号"
            dbSQL &= ",tb1.F021 as tb1_F021"
            dbSQL &= ",tb1.F022 as tb1_F022"
            dbSQL &= ",tb1.F023 as tb1_F023"
            dbSQL &= ",tb1.F012 as tb1_F012"
            dbSQL &= ",tb1.F014 as tb1_F014"
            dbSQL &= ",tb1.F016 as tb1_F016"
            dbSQL &= ",tb1.F018 as tb1_F018"
            dbSQL &= ",tb1.F024 as tb1_F024"
            dbSQL &= ",tb1.F011 as tb1_F011"
            dbSQL &= ",tb1.F013 as tb1_F013"
            dbSQL &= ",tb1.F015 as tb1_F015"
            dbSQL &= ",tb1.F017 as tb1_F017"
            dbSQL &= ",tb1.O031 as tb1_O031"
            dbSQL &= ",tb1.O032 as tb1_O032"
            dbSQL &= ",tb1.O033 as tb1_O033"
            dbSQL &= ",tb1.O034 as tb1_O034"
            dbSQL &= ",tb1.O035 as tb1_O035"
            dbSQL &= ",tb1.O041 as tb1_O041"
            dbSQL &= ",tb1.O042 as tb1_O042"
            dbSQL &= ",tb1.O043 as tb1_O043"
            dbSQL &= ",tb1.O044 as tb1_O044"
            dbSQL &= ",tb1.O045 as tb1_O045"
            dbSQL &= ",tb1.O051 as tb1_O051"
            dbSQL &= ",tb1.O052 as tb1_O052"
            dbSQL &= ",tb1.O053 as tb1_O053"
            dbSQL &= ",tb1.O054 as tb1_O054"
            dbSQL &= ",tb1.O055 as tb1_O055"
            dbSQL &= ",tb1.O061 as tb1_O061"
            dbSQL &= ",tb1.O062 as tb1_O062"
            dbSQL &= ",tb1.O063 as tb1_O063"
            dbSQL &= ",tb1.O064 as tb1_O064"
            dbSQL &= ",tb1.O073 as tb1_O073"
            dbSQL &= ",tb1.O074 as tb1_O074"
            dbSQL &= ",tb1.O081 as tb1_O081"
            dbSQL &= ",tb1.O082 as tb1_O082"
            dbSQL &= ",tb1.O083 as tb1_O083"
            dbSQL &= ",tb1.O084 as tb1_O084"
            dbSQL &= ",tb1.O090 as tb1_O090"
            dbSQL &= ",tb1.O091 as tb1_O091"
            dbSQL &= ",tb1.O092 as tb1_O092"
            dbSQL &= ",tb1.O093 as tb1_O093"
            dbSQL &= ",tb1.O094 as tb1_O094"
            dbSQL &= ",tb1.O095 as tb1_O095"
            dbSQL &= ",tb1.O100 as tb1_O100"
            dbSQL &= ",tb1.O101 as tb1_O101"
            dbSQL &= ",tb1.O102 as tb1_O102"
            dbSQL &= ",tb1.O103 as tb1_O103"
            dbSQL &= ",tb1.O104 as tb1_O104"
            dbSQL &= ",tb1.省令8条 as tb1_省令8条"
            dbSQL &= " from 様式OF as tb1"
            ' Any gikbn1 other than 0 or 1 makes both branches false, so no row is selected and
            ' the function still returns True.
            dbSQL &= " " & " where tb1.年度 = " & " '" & FiscalYear & "' " & " and " & " tb1.都道府県番号 = " & " " & PrefectureNumber.ToString & " " & " and " & _
                " ((" & " " & gikbn1.ToString & " = 0 " & " and " & " tb1.保険者番号 = " & " " & InsurerNumber.ToString & ") " & " or " & " ( " & gikbn1.ToString & "= 1 " & " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号) " & " = 1" & ")" & ")" & " "
            rs = _database.ExecuteSql2(dbSQL)
            If rs.HasRows = True Then
                Do While rs.Read()
                    wｗkNENDO = rs("tb1_年度")
                    wTCD = rs("tb1_都道府県番号")
                    wHCD = rs("tb1_保険者番号")

                    ' F023 is computed by summing the four amounts as Objects, dividing by 1000
                    ' and truncating. For example, a sum of 12,345,678 gives 12345.
                    wF011 = _commonHelper.Round(CDec((rs("tb1_F012") + rs("tb1_F014") + rs("tb1_F016") + rs("tb1_F018")) / 1000), 0, enmRoundType.ROUND_DOWN)
                    ' These reads convert Object to Decimal implicitly, so a DBNull in any of them
                    ' throws and aborts the whole run through the Catch.
                    wO031 = rs("tb1_O033")
                    ' The rates O034, O044 and O054 are kept to five decimals before they multiply
                    ' the matching amounts for O035, O045 and O055.
                    wO031_1 = _commonHelper.Round(rs("tb1_O034"), 5, enmRoundType.ROUND_OFF)
                    wO041 = rs("tb1_O043")
                    wO042_1 = _commonHelper.Round(rs("tb1_O044"), 5, enmRoundType.ROUND_OFF)
                    wO051 = rs("tb1_O053")
                    wO052_1 = _commonHelper.Round(rs("tb1_O054"), 5, enmRoundType.ROUND_OFF)
                    wO092 = rs("tb1_O092")
                    ' O103 is held to eight decimals and is applied to O102 only when it is
                    ' positive (see the O104 assignment).
                    wO103 = _commonHelper.Round(rs("tb1_O103"), 8, enmRoundType.ROUND_OFF)

                    ' F022 stays 0 unless the F011 sum is positive. In that case it becomes the
                    ' TBL01 value of the 様式FTBL01 band whose SH..EH range contains X024 for the
                    ' same year.
                    wF022 = 0
                    ' X024 from 様式X1 for this year, prefecture and insurer is stored as F021 and
                    ' drives both the rate band and O090.
                    wX024 = Refer2("様式X1", "X024", "年度 = " & "'" & wｗkNENDO & "'" & " And 都道府県番号 = " & wTCD & " And 保険者番号 = " & wHCD, "")
                    If wF011 > 0 Then
                        wｗ保険料率 = Refer2("様式FTBL01", "TBL01", wX024 & " >= SH And " & wX024 & " <= EH And NENDO = '" & wｗkNENDO & "'", "")
                        wF022 = wｗ保険料率
                    End If
                    ' Each product of amount and rounded rate is truncated to a whole number.
                    wO035 = _commonHelper.Round(wO031 * wO031_1, 0, enmRoundType.ROUND_DOWN)
                    wO045 = _commonHelper.Round(wO041 * wO042_1, 0, enmRoundType.ROUND_DOWN)
                    wO055 = _commonHelper.Round(wO051 * wO052_1, 0, enmRoundType.ROUND_DOWN)
                    ' O090 is six tenths of the same X024, truncated on the next line: X024 =
                    ' 12345 gives 7407. The 様式X1 lookup runs a second time here instead of reusing
                    ' wX024.
                    wO090 = Refer2("様式X1", "X024", "年度 = " & "'" & wｗkNENDO & "'" & " And 都道府県番号 = " & wTCD & " And 保険者番号 = " & wHCD, "") * 6 / 10
                    wO090 = _commonHelper.Round(wO090, 0, enmRoundType.ROUND_DOWN)

                    ' O091 caps the O033+O043+O053 total at O090. For example, a total of 8000
                    ' against an O090 of 7407 stores 7407.
                    If (wO031 + wO041 + wO051) < wO090 Then
                        wO091 = wO031 + wO041 + wO051
                    Else
                        wO091 = wO090
                    End If
                    ' O093 adds the stored O092 to that capped total.
                    wO093 = wO091 + wO092

                    ' O094 is 4.5% of O090, truncated (7407 gives 333). O095 truncates each of
                    ' O035, O045 and O055 to thousands separately before adding, so 1999 three
                    ' times gives 3, not 5.
                    wO094 = _commonHelper.Round(wO090 * 45 / 1000, 0, enmRoundType.ROUND_DOWN)
                    wO095 = _commonHelper.Round(_commonHelper.Round(wO035 / 1000, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(wO045 / 1000, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(wO055 / 1000, 0, enmRoundType.ROUND_DOWN), 0, enmRoundType.ROUND_DOWN)
                    ' O100 takes the smaller of O094 and O095. O101 is 1% of O093, truncated, and
                    ' O102 is their sum.
                    wO100 = If(wO094 < wO095, wO094, wO095)
                    wO101 = _commonHelper.Round(wO093 * 10 / 1000, 0, enmRoundType.ROUND_DOWN)
                    wO102 = wO100 + wO101

                    ' A NULL text column is rewritten as an empty quoted string rather than left
                    ' NULL.
                    wｗF011 = If(IsDBNull(rs("tb1_F011")), "", rs("tb1_F011"))
                    wｗF013 = If(IsDBNull(rs("tb1_F013")), "", rs("tb1_F013"))
                    wｗF015 = If(IsDBNull(rs("tb1_F015")), "", rs("tb1_F015"))
                    wｗF017 = If(IsDBNull(rs("tb1_F017")), "", rs("tb1_F017"))
                    wｗO031 = If(IsDBNull(rs("tb1_O031")), "", rs("tb1_O031"))
                    wｗO032 = If(IsDBNull(rs("tb1_O032")), "", rs("tb1_O032"))
                    wｗO041 = If(IsDBNull(rs("tb1_O041")), "", rs("tb1_O041"))
                    wｗO042 = If(IsDBNull(rs("tb1_O042")), "", rs("tb1_O042"))
                    wｗO051 = If(IsDBNull(rs("tb1_O051")), "", rs("tb1_O051"))
                    wｗO052 = If(IsDBNull(rs("tb1_O052")), "", rs("tb1_O052"))
                    wｗO073 = If(IsDBNull(rs("tb1_O073")), "", rs("tb1_O073"))
                    wｗO074 = If(IsDBNull(rs("tb1_O074")), "", rs("tb1_O074"))

                    wSQL = "UPDATE 様式OF SET "
                    wSQL &= " F021 =  " & wX024
                    wSQL &= ",F022 =  " & wF022
                    wSQL &= ",F023 =  " & wF011
                    ' F024 is the smaller of F022 and the computed F023 value held in wF011.
                    wSQL &= ",F024 =  " & If(wF022 > wF011, wF011, wF022)
                    wSQL &= ",O035 =  " & wO035
                    wSQL &= ",O045 =  " & wO045
                    wSQL &= ",O055 =  " & wO055
                    wSQL &= ",O090 =  " & wO090
                    wSQL &= ",O091 =  " & wO091
                    wSQL &= ",O093 =  " & wO093
                    wSQL &= ",O094 =  " & wO094
                    wSQL &= ",O095 =  " & wO095
                    wSQL &= ",O100 =  " & wO100
                    wSQL &= ",O101 =  " & wO101
                    wSQL &= ",O102 =  " & wO102
                    ' O104 is O102 times O103, truncated, when O103 is positive; otherwise O102 is
                    ' copied as is.
                    wSQL &= ",O104 =  " & If(wO103 > 0, _commonHelper.Round(wO102 * wO103, 0, enmRoundType.ROUND_DOWN), wO102)
                    ' 省令8条 is refreshed from the 算定省令 変更 value for this year and these keys, with
                    ' single quotes doubled for the SQL literal.
                    wSQL &= ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = " & "'" & wｗkNENDO & "' And TCD = " & wTCD & " And HCD = " & wHCD, ""), "'", "''") & "'"
                    wSQL &= ",F011 = " & "'" & Replace(wｗF011, "'", "''") & "'"
                    wSQL &= ",F013 = " & "'" & Replace(wｗF013, "'", "''") & "'"
                    wSQL &= ",F015 = " & "'" & Replace(wｗF015, "'", "''") & "'"
                    wSQL &= ",F017 = " & "'" & Replace(wｗF017, "'", "''") & "'"
                    wSQL &= ",O031 = " & "'" & Replace(wｗO031, "'", "''") & "'"
                    wSQL &= ",O032 = " & "'" & Replace(wｗO032, "'", "''") & "'"
                    wSQL &= ",O041 = " & "'" & Replace(wｗO041, "'", "''") & "'"
                    wSQL &= ",O042 = " & "'" & Replace(wｗO042, "'", "''") & "'"
                    wSQL &= ",O051 = " & "'" & Replace(wｗO051, "'", "''") & "'"
                    wSQL &= ",O052 = " & "'" & Replace(wｗO052, "'", "''") & "'"
                    wSQL &= ",O073 = " & "'" & Replace(wｗO073, "'", "''") & "'"
                    wSQL &= ",O074 = " & "'" & Replace(wｗO074, "'", "''") & "'"
                    ' Each row is written by its own statement, keyed on PKSEQ, while the reader
                    ' is still positioned on that row.
                    wSQL += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wSQL)
                Loop
            End If
            RetBln = True
            Return RetBln
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the Finally disposes the
            ' reader on both the success and failure paths.
            Throw New Exception("変0F更 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns True after each 様式T row in scope has been recomputed and updated, or rethrows with
    ''' the function name prefixed.
    ''' </summary>
    Public Function 変0T更(gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim RetBln As Boolean = False
        Dim wSQL As String
        Dim dbSQL As String
        Dim wX064 As Decimal
        Dim wA066 As Decimal
        Dim wA056 As Decimal
        Dim wT042 As Decimal
        Dim wT043 As Decimal
        Dim wT101 As Decimal
        Dim wT102 As Decimal
        Dim wT103 As Decimal
        Dim wT104 As Decimal
        Dim wT071 As Decimal
        Dim wT031 As Decimal
        Dim wT121 As Decimal
        Dim wT122 As Decimal
        Dim wT073 As Decimal
        Dim wT033 As Decimal
        Dim wT081 As Decimal
        Dim wT082 As Decimal
        Dim wT083 As Decimal
        Dim wT084 As Decimal
        Dim wT091 As Decimal
        Dim wT092 As Decimal
        Dim wT093 As Decimal
        Dim wT094 As Decimal
        Dim wT111 As Decimal
        Dim wT112 As Decimal
        Dim wT113 As Decimal
        Dim wT114 As Decimal
        Dim wT062 As Decimal
        Dim wT022 As Decimal
        Dim wT072 As Decimal
        Dim wT032 As Decimal
        Dim wT041B As Decimal
        Dim wｗkNENDO As Date
        Dim wｗkTCD As Decimal
        Dim wｗkHCD As Decimal

        Try
            dbSQL = "select "
            dbSQL &= " tb1.PKSEQ as tb1_PKSEQ"
            dbSQL &= ",tb1.年度 as tb1_年度"
            dbSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
            dbSQL &= ",tb1.保険者番号 as tb1_保険者番号"
            dbSQL &= ",tb1.T081 as tb1_T081"
            dbSQL &= ",tb1.T082 as tb1_T082"
            dbSQL &= ",tb1.T083 as tb1_T083"
            dbSQL &= ",tb1.T084 as tb1_T084"
            dbSQL &= ",tb1.T091 as tb1_T091"
            dbSQL &= ",tb1.T092 as tb1_T092"
            dbSQL &= ",tb1.T093 as tb1_T093"
            dbSQL &= ",tb1.T094 as tb1_T094"
            dbSQL &= ",tb1.T101 as tb1_T101"
            dbSQL &= ",tb1.T102 as tb1_T102"
            dbSQL &= ",tb1.T103 as tb1_T103"
            dbSQL &= ",tb1.T104 as tb1_T104"
            dbSQL &= ",tb1.T111 as tb1_T111"
            dbSQL &= ",tb1.T112 as tb1_T112"
            dbSQL &= ",tb1.T113 as tb1_T113"
            dbSQL &= ",tb1.T114 as tb1_T114"
            dbSQL &= ",tb1.T062 as tb1_T062"
            dbSQL &= ",tb1.T022 as tb1_T022"
            dbSQL &= ",tb1.T071 as tb1_T071"
            dbSQL &= ",tb1.T031 as tb1_T031"
            dbSQL &= ",tb1.T072 as tb1_T072"
            dbSQL &= ",tb1.T032 as tb1_T032"
            dbSQL &= ",tb1.T121 as tb1_T121"
            dbSQL &= ",tb1.T122 as tb1_T122"
            dbSQL &= ",tb1.T073 as tb1_T073"
            dbSQL &= ",tb1.T033 as tb1_T033"
            dbSQL &= ",tb1.T041A as tb1_T041A"
            dbSQL &= ",tb1.T041B as tb1_T041B"
            dbSQL &= ",tb1.T042 as tb1_T042"
            dbSQL &= ",tb1.T043 as tb1_T043"
            dbSQL &= ",tb1.T044 as tb1_T044"
            dbSQL &= ",tb1.入力フラグ as tb1_入力フラグ"
            dbSQL &= ",tb1.省令8条 as tb1_省令8条"
            dbSQL &= " from 様式T as tb1"
            ' Uses the same scope filter as 変0F更: gikbn1 = 0 selects only InsurerNumber, and 1
            ' selects insurers flagged SEL = 1 in 保険者マスタ.
            dbSQL &= " " & " where tb1.年度 = " & " '" & FiscalYear & "' " & " and " & " tb1.都道府県番号 = " & " " & PrefectureNumber.ToString & " " & " and " & _
                " ((" & " " & gikbn1.ToString & " = 0 " & " and " & " tb1.保険者番号 = " & " " & InsurerNumber.ToString & ") " & " or " & " ( " & gikbn1.ToString & "= 1 " & " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号) " & " = 1" & ")" & ")" & " "
            rs = _database.ExecuteSql2(dbSQL)
            If rs.HasRows = True Then
                Do While rs.Read()
                    wｗkNENDO = rs("tb1_年度")
                    wｗkTCD = rs("tb1_都道府県番号")
                    wｗkHCD = rs("tb1_保険者番号")
                    ' These numeric reads also convert Object to Decimal implicitly, so a DBNull
                    ' in any of them throws and ends the run.
                    wT081 = rs("tb1_T081")
                    wT082 = rs("tb1_T082")
                    wT083 = rs("tb1_T083")
                    wT084 = rs("tb1_T084")
                    wT091 = rs("tb1_T091")
                    wT092 = rs("tb1_T092")
                    wT093 = rs("tb1_T093")
                    wT094 = rs("tb1_T094")
                    wT111 = rs("tb1_T111")
                    wT112 = rs("tb1_T112")
                    wT113 = rs("tb1_T113")
                    wT114 = rs("tb1_T114")
                    wT062 = rs("tb1_T062")
                    wT022 = rs("tb1_T022")
                    wT072 = rs("tb1_T072")
                    wT032 = rs("tb1_T032")
                    wT041B = rs("tb1_T041B")
                    ' T101..T104 are quotients rounded to whole numbers with ROUND_OFF, set to 0
                    ' when the divisor is 0. For example, T091 = 1,200,000 over T081 = 400 gives
                    ' 3000.
                    wT101 = _commonHelper.Round(If(wT081 = 0, 0, wT091 / wT081), 0, enmRoundType.ROUND_OFF)
                    wT102 = _commonHelper.Round(If(wT082 = 0, 0, wT092 / wT082), 0, enmRoundType.ROUND_OFF)
                    wT103 = _commonHelper.Round(If(wT083 = 0, 0, wT093 / wT083), 0, enmRoundType.ROUND_OFF)
                    wT104 = _commonHelper.Round(If(wT084 = 0, 0, wT094 / wT084), 0, enmRoundType.ROUND_OFF)
                    ' T071 takes three twelfths, and T031 nine twelfths, of a weighted sum less an
                    ' offset. With T101 = 3000, T111 = 10, T102 = 2000, T112 = 5 and T062 = 4000,
                    ' the sum is 36000, and 36000 × 3/12 gives 9000.
                    wT071 = _commonHelper.Round(((wT101 * wT111 + wT102 * wT112 - wT062) * 3 / 12), 0, enmRoundType.ROUND_OFF)
                    wT031 = _commonHelper.Round(((wT103 * wT113 + wT104 * wT114 - wT022) * 9 / 12), 0, enmRoundType.ROUND_OFF)
                    ' T121 and T122 split T072 and T032 by the same three and nine twelfths. For
                    ' example, T072 = 48000 gives 12000.
                    wT121 = _commonHelper.Round((wT072 * 3 / 12), 0, enmRoundType.ROUND_OFF)
                    wT122 = _commonHelper.Round((wT032 * 9 / 12), 0, enmRoundType.ROUND_OFF)
                    ' T073 and T033 take the smaller of the computed figure and its cap, in
                    ' thousands, or 0 when either is negative. For example, min(9000, 12000) /
                    ' 1000 gives 9.
                    wT073 = _commonHelper.Round(If(wT071 < 0 Or wT121 < 0, 0, If(wT071 > wT121, wT121 / 1000, wT071 / 1000)), 0, enmRoundType.ROUND_OFF)
                    wT033 = _commonHelper.Round(If(wT031 < 0 Or wT122 < 0, 0, If(wT031 > wT122, wT122 / 1000, wT031 / 1000)), 0, enmRoundType.ROUND_OFF)
                    ' X064X from 様式X1 is written as T041A and is the divisor of the A066 share. A
                    ' zero X064 forces A066 to 0 instead of dividing.
                    wX064 = Refer2("様式X1", "X064X", "年度 = " & "'" & wｗkNENDO & "'" & " And 都道府県番号 = " & wｗkTCD & " And 保険者番号 = " & wｗkHCD, "")
                    wA066 = If(wX064 = 0, 0, _commonHelper.Round(Refer2("様式32", "A066", "年度 = " & "'" & wｗkNENDO & "'" & " And 都道府県番号 = " & wｗkTCD & " And 保険者番号 = " & wｗkHCD, "") * wT041B / wX064, 0, enmRoundType.ROUND_DOWN))
                    ' The denominator is the sum of 様式3 A056, the prorated A066 share and 様式32
                    ' A094 for the same keys.
                    wA056 = Refer2("様式3", "A056", "年度 = " & "'" & wｗkNENDO & "'" & " And 都道府県番号 = " & wｗkTCD & " And 保険者番号 = " & wｗkHCD, "") + wA066 + Refer2("様式32", "A094", "年度 = " & "'" & wｗkNENDO & "'" & " And 都道府県番号 = " & wｗkTCD & " And 保険者番号 = " & wｗkHCD, "")
                    ' T042 expresses the T033+T073 total as a percentage of that denominator,
                    ' rounded with ROUND_UP at three decimals, or 0 when the denominator is 0. For
                    ' example, 12 over 30000 gives 0.04.
                    wT042 = If(wA056 = 0, 0, _commonHelper.Round(((wT033 + wT073) / wA056) * 100, 3, enmRoundType.ROUND_UP))
                    ' At 0.031 or above, the total is carried into T043, floored at 0; below that,
                    ' T043 is 0. In the example, 0.04 passes, so 12 is kept.
                    wT043 = If(wT042 >= 0.031, If(wT033 + wT073 >= 0, wT033 + wT073, 0), 0)
                    wSQL = "UPDATE 様式T SET "
                    wSQL &= " T101 =  " & wT101
                    wSQL &= ",T102 =  " & wT102
                    wSQL &= ",T103 =  " & wT103
                    wSQL &= ",T104 =  " & wT104
                    wSQL &= ",T071 =  " & wT071
                    wSQL &= ",T031 =  " & wT031
                    wSQL &= ",T121 =  " & wT121
                    wSQL &= ",T122 =  " & wT122
                    wSQL &= ",T073 =  " & wT073
                    wSQL &= ",T033 =  " & wT033
                    ' Columns are filled from the computed values by position, not by variable
                    ' name: T042 receives wA056, and T043 receives the percentage held in wT042.
                    wSQL &= ",T041A =  " & wX064
                    wSQL &= ",T042 =  " & wA056
                    wSQL &= ",T043 =  " & wT042
                    ' When 入力フラグ is 1, the existing T044 is written back unchanged, so the stored
                    ' value survives recalculation. Any other flag stores the computed wT043.
                    wSQL += ",T044 =  " & If(rs("tb1_入力フラグ") <> 1, wT043, rs("tb1_T044"))
                    ' 省令8条 is refreshed the same way as in 変0F更.
                    wSQL &= ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = " & "'" & wｗkNENDO & "' And TCD = " & wｗkTCD & " And HCD = " & wｗkHCD, ""), "'", "''") & "'"
                    wSQL += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wSQL)
                Loop
            End If
            RetBln = True
            Return RetBln
        Catch ex As Exception
            ' The function name is prepended to the message, and the original exception is kept as
            ' the inner exception for the caller.
            Throw New Exception("変0T更 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function
#End Region

End Class
