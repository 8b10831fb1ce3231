' Recalculates the derived amount columns of HENY12 rows for the current fiscal year and
' prefecture. For each selected row it fetches seven base amounts through Refer2, keyed by that
' row's NENDO, TCD and HCD from HENY11 and HENY08002. It takes 32% (40% for k2) of each, rounds
' down, and builds subtotals. It then writes the bases, shares and totals back to the same row by
' PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper come from the
' rest of the partial class.
Imports System.Data.OleDb
Imports System.Data.Odbc

Imports BRINOVAN.FirstClass
Imports System.Web.Caching
Imports System.Web
Imports System.Math

Partial Public Class ClsKousinH


    'クラス


    Public Function H11更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the reader was ever opened, for
        ' example when ExecuteSql2 itself throws.
        Dim daH11 As OdbcDataReader = Nothing
        ' The function either returns True after the loop or throws, so False is never actually
        ' returned to a caller.
        H11更 = False
        Dim sql As String
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.H0011 as tb1_H0011"
        sql &= ",tb1.H0021 as tb1_H0021"
        sql &= ",tb1.H0031 as tb1_H0031"
        sql &= ",tb1.H0041 as tb1_H0041"
        sql &= ",tb1.H0042 as tb1_H0042"
        sql &= ",tb1.H0051 as tb1_H0051"
        sql &= ",tb1.H0052 as tb1_H0052"
        sql &= ",tb1.H0061 as tb1_H0061"
        sql &= ",tb1.H0062 as tb1_H0062"
        sql &= ",tb1.H0091 as tb1_H0091"
        sql &= ",tb1.H0092 as tb1_H0092"
        sql &= ",tb1.H0121 as tb1_H0121"
        sql &= ",tb1.H0122 as tb1_H0122"
        sql &= ",tb1.H0131 as tb1_H0131"
        sql &= ",tb1.H0132 as tb1_H0132"
        sql &= ",tb1.H0141 as tb1_H0141"
        sql &= ",tb1.H0142 as tb1_H0142"
        sql &= ",tb1.H0151 as tb1_H0151"
        sql &= ",tb1.H0152 as tb1_H0152"
        sql &= ",tb1.H0171 as tb1_H0171"
        sql &= ",tb1.H0172 as tb1_H0172"
        sql &= ",tb1.H0301 as tb1_H0301"
        sql &= ",tb1.H0302 as tb1_H0302"
        sql &= " from HENY12 as tb1"
        ' gikbn1 picks the row set. With 0, only the row whose HCD equals InsurerNumber matches.
        ' With 1, every HCD whose 保険者マスタ SEL is 1 matches. Any other value matches nothing. HCD
        ' must also lie between 1 and 299, since the literal 001 is numeric.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'" _
                                & "  and  tb1.TCD =  " & PrefectureNumber.ToString & "" _
                                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "" _
                                & "  and   " & gikbn1.ToString & " = 0)" _
                                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" _
                                & "  and   " & gikbn1.ToString & "= 1))" _
                                & "  and  tb1.HCD between 001 and 299 "


        Try
            Dim updateSql As String

            ' The UPDATEs below run through _database while this reader is still open, one per row
            ' read.
            daH11 = _database.ExecuteSql2(sql)
            ' With no rows the loop is skipped and the method still reports success.
            If daH11.HasRows Then

                Do Until daH11.Read = False

                    '計算項目
                    Dim k1 As Decimal
                    Dim k2 As Decimal
                    Dim k3 As Decimal
                    Dim k4 As Decimal
                    Dim k5 As Decimal
                    Dim k6 As Decimal
                    Dim k9 As Decimal

                    '変数
                    Dim k0011 As Decimal
                    Dim k0021 As Decimal
                    Dim k0042 As Decimal
                    Dim k0052 As Decimal
                    Dim k0092 As Decimal
                    Dim k0122 As Decimal
                    Dim k0132 As Decimal
                    Dim k0142 As Decimal
                    Dim k0152 As Decimal
                    Dim k0172 As Decimal

                    '計算項目
                    k1 = Refer2("HENY11", "H0535", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "") _
                       - Refer2("HENY08002", "H5303", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "") _
                       + Refer2("HENY08002", "H5313", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "") _
                       - Refer2("HENY08002", "H5293", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "") _
                       - Refer2("HENY11", "H0082", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")
                    ' k1 above combines five lookups as HENY11.H0535 − H5303 + H5313 − H5293 −
                    ' HENY11.H0082. Every other base is a single Refer2 call with the same
                    ' NENDO/TCD/HCD condition taken from the current row.
                    k2 = Refer2("HENY11", "H0073", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")
                    k3 = Refer2("HENY08002", "H5211", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")
                    k4 = Refer2("HENY08002", "H5272", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")
                    ' k5 and k6 pass a two-column expression text as the column argument instead
                    ' of a single column name.
                    k5 = Refer2("HENY08002", "H5241-H5321", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")
                    k6 = Refer2("HENY08002", "H5252-H5322", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")
                    k9 = Refer2("HENY11", "H0561", "NENDO" & " = '" & daH11("tb1_NENDO") & "'" & " And " & "TCD" & " = " & daH11("tb1_TCD") & " And " & "HCD" & " = " & daH11("tb1_HCD"), "")

                    '---------------------------------
                    'ROUND
                    '---------------------------------
                    k0042 = _commonHelper.Round((k1 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    ' Each share is the base times a percentage, rounded to 0 digits with
                    ' ROUND_DOWN. For example, k1 = 1234 gives 1234 × 32 / 100 = 394.88, stored as
                    ' 394, and k2 = 1005 gives 402.
                    k0052 = _commonHelper.Round((k2 * 40) / 100, 0, enmRoundType.ROUND_DOWN)
                    k0092 = _commonHelper.Round((k3 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    k0122 = _commonHelper.Round((k4 * 32) / 100, 0, enmRoundType.ROUND_DOWN)

                    '-------------------------------------
                    'SUM
                    '-------------------------------------
                    k0132 = k0092 + k0122
                    ' k5 and k6 get their 32% shares here, after k0132 is formed from the shares
                    ' of k3 and k4.
                    k0142 = _commonHelper.Round((k5 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    k0172 = _commonHelper.Round((k6 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    ' The sum of the k5 and k6 shares. Each share is rounded before adding, so the
                    ' result can differ from rounding (k5 + k6) × 32%.
                    k0152 = k0142 + k0172
                    ' Sum of all six 32% shares. For example, 394 + 10 + 20 = 424.
                    k0011 = k0042 + k0152 + k0132
                    k0021 = k0052

                    ' Values are concatenated straight into the statement text, so each column
                    ' gets the Decimal's string form.
                    updateSql = "UPDATE HENY12 SET "
                    updateSql &= " H0011 =  " & k0011
                    updateSql &= ",H0021 =  " & k0021
                    ' Grand total of the two share columns. For example, 424 + 402 = 826.
                    updateSql &= ",H0031 =  " & (k0011 + k0021)
                    updateSql &= ",H0041 =  " & k1
                    ' Applies the same rounding again to an already rounded share before writing
                    ' it.
                    updateSql &= ",H0042 =  " & _commonHelper.Round(k0042, 0, enmRoundType.ROUND_DOWN)
                    updateSql &= ",H0051 =  " & k2
                    updateSql &= ",H0052 =  " & _commonHelper.Round(k0052, 0, enmRoundType.ROUND_DOWN)
                    updateSql &= ",H0061 =  " & (k1 + k2)
                    updateSql &= ",H0062 =  " & (k0042 + k0052)
                    updateSql &= ",H0091 =  " & k3
                    updateSql &= ",H0092 =  " & _commonHelper.Round(k0092, 0, enmRoundType.ROUND_DOWN)
                    updateSql &= ",H0121 =  " & k4
                    updateSql &= ",H0122 =  " & _commonHelper.Round(k0122, 0, enmRoundType.ROUND_DOWN)
                    updateSql &= ",H0131 =  " & (k3 + k4)
                    updateSql &= ",H0132 =  " & k0132
                    updateSql &= ",H0141 =  " & k5
                    updateSql &= ",H0142 =  " & _commonHelper.Round(k0142, 0, enmRoundType.ROUND_DOWN)
                    updateSql &= ",H0151 =  " & (k5 + k6)
                    updateSql &= ",H0152 =  " & k0152
                    updateSql &= ",H0171 =  " & k6
                    updateSql &= ",H0172 =  " & _commonHelper.Round(k0172, 0, enmRoundType.ROUND_DOWN)
                    updateSql &= ",H0301 =  " & k9
                    ' H0302 is the only share computed inline; no other column is derived from it.
                    updateSql &= ",H0302 =  " & _commonHelper.Round((k9 * 32) / 100, 0, enmRoundType.ROUND_DOWN)
                    ' PKSEQ from the row just read targets exactly that HENY12 record.
                    updateSql += " where PKSEQ = " & daH11("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(updateSql)

                Loop

            End If
            ' Reached only after every selected row has been updated, including when none were
            ' selected.
            H11更 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("H11更 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path, closing the reader that the select
            ' opened.
            If daH11 IsNot Nothing Then
                daH11.Dispose()
            End If
        End Try
    End Function


End Class
