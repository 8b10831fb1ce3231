' Recomputes summary columns of JISY012 for the current fiscal year, prefecture and selected
' insurers. One select picks the target rows. For each row the code fetches figures from other
' tables through Refer2, combines them with amounts already stored in that row, and writes them
' back with one UPDATE keyed on PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber and _database
' must be set before the call, since they feed the filter and run both statements.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '----------------------------------------------------------------------
    '　機能：JISY012 更新処理
    '　引数：gikbn1  =  処理区分
    '----------------------------------------------------------------------
    Public Function J0102更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Str As String
        ' Ret stays False only when an exception occurs, and the catch then rethrows, so False is
        ' never returned. Any normal return gives True, even when no row matches.
        Dim Ret As Boolean = False

        ' Every value is concatenated into the SQL text. FiscalYear goes in quoted as a string,
        ' while PrefectureNumber, InsurerNumber and gikbn1 go in as bare numbers.
        Str = "select "
        Str = Str & " tb1.PKSEQ as tb1_PKSEQ"
        Str = Str & ",tb1.NENDO as tb1_NENDO"
        Str = Str & ",tb1.TUKI as tb1_TUKI"
        Str = Str & ",tb1.TCD as tb1_TCD"
        Str = Str & ",tb1.HCD as tb1_HCD"
        Str = Str & ",tb1.DIV as tb1_DIV"
        Str = Str & ",tb1.CHKKEY as tb1_CHKKEY"
        Str = Str & ",tb1.J0061 as tb1_J0061"
        Str = Str & ",tb1.J0062 as tb1_J0062"
        Str = Str & ",tb1.J0063 as tb1_J0063"
        Str = Str & ",tb1.J0064 as tb1_J0064"
        Str = Str & ",tb1.J0065 as tb1_J0065"
        Str = Str & ",tb1.J0071 as tb1_J0071"
        Str = Str & ",tb1.J0072 as tb1_J0072"
        Str = Str & ",tb1.J0073 as tb1_J0073"
        Str = Str & ",tb1.J0074 as tb1_J0074"
        Str = Str & ",tb1.J0081 as tb1_J0081"
        Str = Str & ",tb1.J0082 as tb1_J0082"
        Str = Str & ",tb1.J0083 as tb1_J0083"
        Str = Str & ",tb1.J0084 as tb1_J0084"
        Str = Str & ",tb1.J0091 as tb1_J0091"
        Str = Str & ",tb1.J0092 as tb1_J0092"
        Str = Str & ",tb1.J0093 as tb1_J0093"
        Str = Str & ",tb1.J0094 as tb1_J0094"
        Str = Str & ",tb1.J0121 as tb1_J0121"
        Str = Str & ",tb1.J0122 as tb1_J0122"
        Str = Str & ",tb1.J0123 as tb1_J0123"
        Str = Str & ",tb1.J0124 as tb1_J0124"
        Str = Str & ",tb1.J0141 as tb1_J0141"
        Str = Str & ",tb1.J0142 as tb1_J0142"
        Str = Str & ",tb1.J0143 as tb1_J0143"
        Str = Str & ",tb1.J0144 as tb1_J0144"
        Str = Str & " from JISY012 as tb1"
        Str = Str & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        Str = Str & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 chooses the insurer filter. A value of 0 keeps only rows whose HCD equals
        ' InsurerNumber, and 1 keeps every HCD whose 保険者マスタ row for the same TCD has SEL = 1. Any
        ' other value matches no row.
        Str = Str & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( " & "(select SEL from 保険者マスタ where " & " " & "TCD = tb1.TCD" & " " & " and " & " " & "HCD = tb1.HCD)" & " " & " = 1" & " " & " and  " & " " & gikbn1.ToString & "= 1))"
        ' Whatever gikbn1 is, only HCD values from 300 through 887 inclusive are processed.
        Str = Str & "  and " & " tb1.HCD between 300 and 887 "

        Try
            ' Str is reused for each UPDATE below, so the select text is overwritten once the
            ' reader is open.
            dr = _database.ExecuteSql2(Str)
            If dr.HasRows = True Then
                While dr.Read
                    ' Each _合 value is either one JISY12 column for the same NENDO, TCD and HCD,
                    ' fetched through Refer2, or an amount already stored in this JISY012 row.
                    ' These values are paired and compared below.
                    Dim J0081_合 As Decimal = Refer2("JISY12", "J0084", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0091_合 As Decimal = dr("tb1_J0082")
                    Dim J0121_合 As Decimal = Refer2("JISY12", "J0114", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0141_合 As Decimal = dr("tb1_J0092")
                    Dim J0171_合 As Decimal = Refer2("JISY12", "J0144", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0201_合 As Decimal = dr("tb1_J0122")
                    Dim J0221_合 As Decimal = Refer2("JISY12", "J0184", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0241_合 As Decimal = dr("tb1_J0142")

                    ' J0071 totals the four looked-up amounts and J0072 totals the four stored
                    ' amounts. Both totals depend only on this row's keys and contents.
                    Dim J0071 As Decimal = J0081_合 + J0121_合 + J0221_合 + J0171_合
                    Dim J0072 As Decimal = J0091_合 + J0141_合 + J0241_合 + J0201_合

                    Str = "UPDATE JISY012 SET "
                    ' J0061 adds JISY101.J0533 and JISY102 J0533+J0633, each for DIV 00 and DIV
                    ' 01, so four lookups are summed.
                    Str = Str & " J0061 =  " _
                        & (Refer2("JISY101", "J0533", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                        & "DIV" & " = " & "00", "") _
                        + Refer2("JISY102", "J0533+J0633", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                        & "DIV" & " = " & "00", "") _
                        + Refer2("JISY101", "J0533", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                        & "DIV" & " = " & "01", "") _
                        + Refer2("JISY102", "J0533+J0633", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                        & "DIV" & " = " & "01", "")).ToString()
                    ' J0062 to J0064 are each copied from a single JISY07041 column keyed by
                    ' NENDO, TCD and HCD, with no DIV condition.
                    Str = Str & ",J0062 =  " & Refer2("JISY07041", "J5242", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "").ToString()
                    Str = Str & ",J0063 =  " & Refer2("JISY07041", "J5323", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "").ToString()
                    Str = Str & ",J0064 =  " & Refer2("JISY07041", "J5283", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD"), "").ToString()

                    ' J0065 adds JISY101.J0071 for DIV 00 and DIV 01.
                    Str = Str & ",J0065 =  " & (Refer2("JISY101", "J0071", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                        & "DIV" & " = " & "00", "") _
                        + Refer2("JISY101", "J0071", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & dr("tb1_TCD") & " And " _
                        & "HCD" & " = " & dr("tb1_HCD") & " And " _
                        & "DIV" & " = " & "01", "")).ToString()

                    Str = Str & ",J0071 =  " & J0071.ToString
                    Str = Str & ",J0072 =  " & J0072.ToString
                    ' Each pair of columns splits a difference by sign: only the larger side's
                    ' excess is written, and the other column gets 0. For example, J0071 = 500 and
                    ' J0072 = 300 give J0073 = 200 and J0074 = 0, while equal totals put 0 in
                    ' both.
                    Str = Str & ",J0073 =  " & (If(J0071 > J0072, J0071 - J0072, 0)).ToString
                    Str = Str & ",J0074 =  " & (If(J0072 > J0071, J0072 - J0071, 0)).ToString
                    ' J0081, J0091, J0121 and J0141 receive the looked-up values. J0082, J0092,
                    ' J0122 and J0142 are not written; they only serve as the comparison side.
                    Str = Str & ",J0081 =  " & J0081_合.ToString
                    Str = Str & ",J0083 =  " & (If(J0081_合 > J0091_合, J0081_合 - J0091_合, 0)).ToString
                    Str = Str & ",J0084 =  " & (If(J0091_合 > J0081_合, J0091_合 - J0081_合, 0)).ToString
                    Str = Str & ",J0091 =  " & J0121_合.ToString
                    Str = Str & ",J0093 =  " & (If(J0121_合 > J0141_合, J0121_合 - J0141_合, 0)).ToString
                    Str = Str & ",J0094 =  " & (If(J0141_合 > J0121_合, J0141_合 - J0121_合, 0)).ToString
                    Str = Str & ",J0121 =  " & J0171_合.ToString
                    Str = Str & ",J0123 =  " & (If(J0171_合 > J0201_合, J0171_合 - J0201_合, 0)).ToString
                    Str = Str & ",J0124 =  " & (If(J0201_合 > J0171_合, J0201_合 - J0171_合, 0)).ToString
                    Str = Str & ",J0141 =  " & J0221_合.ToString
                    Str = Str & ",J0143 =  " & (If(J0221_合 > J0241_合, J0221_合 - J0241_合, 0)).ToString
                    Str = Str & ",J0144 =  " & (If(J0241_合 > J0221_合, J0241_合 - J0221_合, 0)).ToString
                    ' The PKSEQ just read selects the single row this iteration updates.
                    Str = Str & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each UPDATE is issued on its own while the reader is still open. If an
                    ' exception occurs partway through, the rows already updated keep their new
                    ' values.
                    _database.ExecuteSql(Str)
                End While
            End If
            Ret = True
        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed to the message, and the
            ' original exception is kept as the inner exception.
            Throw New Exception("J0102更 " & ex.Message, ex)
        Finally
            ' The reader is closed on both success and failure. It is still Nothing if ExecuteSql2
            ' threw before returning.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return Ret
    End Function

End Class
