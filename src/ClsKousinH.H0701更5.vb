' Recalculates summary columns of HENY08012 rows for the current FiscalYear and PrefectureNumber.
' The select picks the rows to touch, and gikbn1 decides whether that is one insurer or every
' insurer flagged in 保険者マスタ. For each row read, the method pulls matching values from HENY08011
' and HENY071 through Refer2 and combines them with the row's own H3/H4 columns. It then writes
' the totals back with one UPDATE per row, keyed on PKSEQ. It relies on the class's shared
' _database, FiscalYear, PrefectureNumber and InsurerNumber.
Option Explicit On

Imports System.Data.Odbc
Imports System.Math
Imports BRINOVAN.Transfer
Imports BRINOVAN.Taisyou
Imports BRINOVAN.Kyouyou
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ClsKousinH

    ' =========================================================================================================================
    ' 機能    :   修正後処理
    ' =========================================================================================================================
    Public Function H0701更5(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim keisan As Boolean = False
        Dim kyok As String

        Dim sql As String = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H3181 as tb1_H3181"
        sql = sql & ",tb1.H3183 as tb1_H3183"
        sql = sql & ",tb1.H3187 as tb1_H3187"
        sql = sql & ",tb1.H4181 as tb1_H4181"
        sql = sql & ",tb1.H4183 as tb1_H4183"
        sql = sql & ",tb1.H4187 as tb1_H4187"
        sql = sql & ",tb1.H4201 as tb1_H4201"
        sql = sql & ",tb1.H4203 as tb1_H4203"
        sql = sql & ",tb1.H4207 as tb1_H4207"
        sql = sql & ",tb1.H1191 as tb1_H1191"
        sql = sql & ",tb1.H2191 as tb1_H2191"
        sql = sql & ",tb1.H3191 as tb1_H3191"
        sql = sql & ",tb1.H4191 as tb1_H4191"
        sql = sql & ",tb1.H5191 as tb1_H5191"
        sql = sql & " from HENY08012 as tb1"

        ' gikbn1 = 0 limits rows to InsurerNumber. gikbn1 = 1 takes every HCD whose 保険者マスタ SEL is
        ' 1. Any other value matches no row, so nothing is updated and True is still returned.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        sql = sql & " and   " & gikbn1.ToString & " = 0) or ( ("
        sql = sql & "select SEL from 保険者マスタ where  TCD = tb1.TCD"
        sql = sql & "  and  HCD = tb1.HCD)  = 1"
        sql = sql & "  and   " & gikbn1.ToString & "= 1)) "
        ' BETWEEN is inclusive, so HCD 300 and 887 are both processed.
        sql = sql & " and  tb1.HCD between 300 and 887 "

        Try
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows Then
                Do Until dr.Read = False
                    ' Each of these values is looked up separately in HENY08011, using the current
                    ' row's NENDO, TCD and HCD as the condition. That means six queries per row
                    ' here.
                    Dim w制H1181 As Decimal = Refer2("HENY08011", "H1181", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H1183 As Decimal = Refer2("HENY08011", "H1183", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H1187 As Decimal = Refer2("HENY08011", "H1187", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H2181 As Decimal = Refer2("HENY08011", "H2181", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H2183 As Decimal = Refer2("HENY08011", "H2183", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H2187 As Decimal = Refer2("HENY08011", "H2187", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' These values come straight from the selected row. A NULL column cannot
                    ' convert to Decimal, so it raises an error that the Catch rethrows.
                    Dim w制H3181 As Decimal = dr("tb1_H3181")
                    Dim w制H3183 As Decimal = dr("tb1_H3183")
                    Dim w制H3187 As Decimal = dr("tb1_H3187")
                    Dim w制H4181 As Decimal = dr("tb1_H4181")
                    Dim w制H4183 As Decimal = dr("tb1_H4183")
                    Dim w制H4187 As Decimal = dr("tb1_H4187")

                    ' The four HENY071 values for the same NENDO/TCD/HCD feed H1191–H5191 below.
                    Dim w制H0351 As Decimal = Refer2("HENY071", "H0351", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H0352 As Decimal = Refer2("HENY071", "H0352", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H0353 As Decimal = Refer2("HENY071", "H0353", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w制H0354 As Decimal = Refer2("HENY071", "H0354", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    kyok = "UPDATE HENY08012 SET "

                    ' + binds tighter than &, so each sum is computed as a Decimal before it is
                    ' appended. For example, H1181=10, H2181=20, H3181=30 and H4181=40 give H4201
                    ' = 100.
                    kyok = kyok & " H4201 =  " & w制H1181 + w制H2181 + w制H3181 + w制H4181 & ""
                    kyok = kyok & ",H4203 =  " & w制H1183 + w制H2183 + w制H3183 + w制H4183 & ""
                    kyok = kyok & ",H4207 =  " & w制H1187 + w制H2187 + w制H3187 + w制H4187 & ""
                    kyok = kyok & ",H1191 =  " & w制H0351 & ""
                    kyok = kyok & ",H2191 =  " & w制H0352 & ""
                    kyok = kyok & ",H3191 =  " & w制H0353 & ""
                    kyok = kyok & ",H4191 =  " & w制H0354 & ""
                    ' H5191 is the total of the four copied values; for example, 1, 2, 3 and 4
                    ' give 10.
                    kyok = kyok & ",H5191 =  " & w制H0351 + w制H0352 + w制H0353 + w制H0354 & ""


                    ' PKSEQ restricts the UPDATE to exactly the row just read.
                    kyok = kyok & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(kyok)
                Loop
            End If
            ' This line is reached only after every row has been updated. A failure never returns
            ' False; it always surfaces as an exception.
            keisan = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H0701更5 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return keisan

    End Function
End Class
