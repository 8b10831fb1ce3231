' Rebuilds the monthly figures on HENY02 rows for the current fiscal year and prefecture by
' copying them from GETUA0. H02転 first selects the target rows, either for one insurer or for
' every insurer flagged in the insurer master. For each row it reads two GETUA0 columns for each
' of the twelve months of that row's year. It then writes those 24 values back, along with their
' yearly sums and monthly averages. The reader stays open while each row's UPDATE runs, and the
' reader is disposed at the end.
Imports BRINOVAN.ClsCom
Imports BRINOVAN.Const_Renamed
Imports BRINOVAN.Z_DB
Imports BRINOVAN.Z_ODBC

Partial Public Class ClsKousinH

    ''' <summary>
    ''' 都道府県負担から保険者負担へ 'ADD 2017.4.19
    ''' </summary>
    Public Function H02転(ByVal gikbn1 As Integer) As Boolean
        ' The function either returns True after every selected row is processed or throws, so
        ' callers never actually receive this False.
        H02転 = False
        Dim dr As Odbc.OdbcDataReader = Nothing

        ' PKSEQ is the key for the per-row UPDATE, and NENDO, TCD and HCD form the GETUA0 lookup
        ' keys inside the loop.
        Dim SQL As String = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ" 'ADD 2017.10.19
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.H0011 as tb1_H0011"
        SQL &= ",tb1.H0012 as tb1_H0012"
        SQL &= ",tb1.H0021 as tb1_H0021"
        SQL &= ",tb1.H0022 as tb1_H0022"
        SQL &= ",tb1.H0031 as tb1_H0031"
        SQL &= ",tb1.H0032 as tb1_H0032"
        SQL &= ",tb1.H0041 as tb1_H0041"
        SQL &= ",tb1.H0042 as tb1_H0042"
        SQL &= ",tb1.H0051 as tb1_H0051"
        SQL &= ",tb1.H0052 as tb1_H0052"
        SQL &= ",tb1.H0061 as tb1_H0061"
        SQL &= ",tb1.H0062 as tb1_H0062"
        SQL &= ",tb1.H0071 as tb1_H0071"
        SQL &= ",tb1.H0072 as tb1_H0072"
        SQL &= ",tb1.H0081 as tb1_H0081"
        SQL &= ",tb1.H0082 as tb1_H0082"
        SQL &= ",tb1.H0091 as tb1_H0091"
        SQL &= ",tb1.H0092 as tb1_H0092"
        SQL &= ",tb1.H0101 as tb1_H0101"
        SQL &= ",tb1.H0102 as tb1_H0102"
        SQL &= ",tb1.H0111 as tb1_H0111"
        SQL &= ",tb1.H0112 as tb1_H0112"
        SQL &= ",tb1.H0121 as tb1_H0121"
        SQL &= ",tb1.H0122 as tb1_H0122"
        SQL &= ",tb1.H0131 as tb1_H0131"
        SQL &= ",tb1.H0132 as tb1_H0132"
        SQL &= ",tb1.H0141 as tb1_H0141"
        SQL &= ",tb1.H0142 as tb1_H0142"
        SQL &= " from HENY02 as tb1"
        ' FiscalYear is compared as a quoted string, while the prefecture and insurer numbers go
        ' in unquoted as numbers.
        SQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        SQL &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is embedded as a literal so the SQL itself picks the branch: 0 keeps only the
        ' current InsurerNumber, and 1 keeps every insurer in the prefecture whose master row has
        ' SEL = 1. Any other value matches neither branch, so nothing is updated, yet the function
        ' still returns True.
        SQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        SQL &= "  and   " & gikbn1.ToString & " = 0)"
        SQL &= " or ( "
        ' The scalar subquery looks up the master row with the same TCD and HCD. If no such row
        ' exists it yields NULL, the comparison with 1 fails, and that HENY02 row is excluded.
        SQL &= "(select SEL from 保険者マスタ where "
        SQL &= " TCD = tb1.TCD"
        SQL &= "  and  HCD = tb1.HCD)  = 1"
        SQL &= "  and   " & gikbn1.ToString & "= 1))"
        ' This range sits outside the OR parentheses, so it limits both the single-insurer and the
        ' flagged-insurer branches.
        SQL &= "  and  tb1.HCD between 300 and 887 " 'ADD 2017.10.19

        Try
            ' If ExecuteSql2 returns anything other than an OdbcDataReader, CType throws, and the
            ' Catch below wraps that error.
            dr = CType(_database.ExecuteSql2(SQL), Odbc.OdbcDataReader)
            ' With no matching rows the loop is skipped, no update happens, and the result is
            ' still True.
            If dr.HasRows Then
                Do Until dr.Read = False

                    ' Each month's key is built from the first four characters of NENDO plus the
                    ' first day of that month. For example, NENDO "2019" gives TUKI '2019/01/01'
                    ' here. A NENDO shorter than four characters makes Substring throw. The n1
                    ' variables come from G0A016 and the n2 variables from G0A113, for the same
                    ' TCD and HCD as the current row.
                    Dim A11 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/01/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A12 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/01/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A21 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/02/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A22 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/02/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A31 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/03/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A32 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/03/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A41 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/04/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A42 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/04/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A51 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/05/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A52 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/05/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A61 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/06/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A62 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/06/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A71 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/07/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A72 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/07/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A81 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/08/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A82 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/08/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A91 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/09/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A92 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/09/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A101 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/10/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A102 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/10/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A111 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/11/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A112 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/11/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A121 As Decimal = Refer2("GETUA0", "G0A016", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/12/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60
                    Dim A122 As Decimal = Refer2("GETUA0", "G0A113", "TUKI = '" & dr("tb1_NENDO").ToString.Substring(0, 4) & "/12/01' And TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")   'MOD 2020/02/19 Ver 1.60

                    ' These are yearly totals across the twelve monthly lookups, one total for
                    ' each source column.
                    Dim A13 As Decimal = A11 + A21 + A31 + A41 + A51 + A61 + A71 + A81 + A91 + A101 + A111 + A121
                    Dim A14 As Decimal = A12 + A22 + A32 + A42 + A52 + A62 + A72 + A82 + A92 + A102 + A112 + A122

                    ' Month n goes to H00n1/H00n2; for example, March's A31 and A32 go to H0031
                    ' and H0032, and months 10 to 12 use H0101 to H0122.
                    SQL = "UPDATE HENY02 SET "
                    SQL &= " H0011 =  " & A11
                    SQL &= ",H0012 =  " & A12
                    SQL &= ",H0021 =  " & A21
                    SQL &= ",H0022 =  " & A22
                    SQL &= ",H0031 =  " & A31
                    SQL &= ",H0032 =  " & A32
                    SQL &= ",H0041 =  " & A41
                    SQL &= ",H0042 =  " & A42
                    SQL &= ",H0051 =  " & A51
                    SQL &= ",H0052 =  " & A52
                    SQL &= ",H0061 =  " & A61
                    SQL &= ",H0062 =  " & A62
                    SQL &= ",H0071 =  " & A71
                    SQL &= ",H0072 =  " & A72
                    SQL &= ",H0081 =  " & A81
                    SQL &= ",H0082 =  " & A82
                    SQL &= ",H0091 =  " & A91
                    SQL &= ",H0092 =  " & A92
                    SQL &= ",H0101 =  " & A101
                    SQL &= ",H0102 =  " & A102
                    SQL &= ",H0111 =  " & A111
                    SQL &= ",H0112 =  " & A112
                    SQL &= ",H0121 =  " & A121
                    SQL &= ",H0122 =  " & A122
                    ' H0131 and H0132 hold the yearly totals, and H0141 and H0142 hold the totals
                    ' divided by 12.
                    SQL &= ",H0131 =  " & A13
                    SQL &= ",H0132 =  " & A14
                    ' Rounds to zero decimals in ROUND_DOWN mode. For example, a total of 1000
                    ' gives 1000 / 12 = 83.33…, which is stored as 83.
                    SQL &= ",H0141 =  " & _commonHelper.Round(A13 / 12, 0, enmRoundType.ROUND_DOWN)
                    SQL &= ",H0142 =  " & _commonHelper.Round(A14 / 12, 0, enmRoundType.ROUND_DOWN)
                    ' Keying on PKSEQ updates exactly the row just read. Matching on NENDO/TCD/HCD
                    ' instead could touch several rows.
                    SQL &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";" 'UPD 2017.10.19
                    ' Each row is written as soon as it is read, and this method opens no
                    ' transaction of its own. If a later row fails, rows already updated stay
                    ' changed.
                    _database.ExecuteSql(SQL)
                Loop
            End If
            ' Reached only after the whole reader has been consumed.
            H02転 = True
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which conversion
            ' failed, and the original exception is kept as the inner exception.
            Throw New Exception("H02転 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an update or
            ' lookup throws partway through the loop.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
