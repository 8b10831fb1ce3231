' Recomputes derived totals in table HENY08022 for the current FiscalYear and PrefectureNumber.
' H0702更5 selects the matching rows. For each row it gathers six values from HENY08021 through
' Refer2, six from the row itself and four from HENY072. It then writes sums and copies back to
' that same row with one UPDATE keyed by PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber,
' _database and Refer2 are class members that the method reads, and the UPDATEs are issued while
' the reader still walks the result set.
Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class ClsKousinH


    ''' <summary>
    ''' gikbn1 picks the row filter: 0 limits rows to HCD equal to InsurerNumber, and 1 takes every
    ''' HCD whose 保険者マスタ row has SEL = 1. Any other value matches no row, so the method returns True
    ''' without updating anything.
    ''' </summary>
    Public Function H0702更5(ByVal gikbn1 As Integer) As Boolean
        Dim Dr1 As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim SqlW As String

        ' The function only ever returns True; every failure surfaces as an exception from the
        ' Catch instead of a False result.
        H0702更5 = False

        Sql = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.CHKKEY as tb1_CHKKEY"
        Sql = Sql & ",tb1.H3181 as tb1_H3181"
        Sql = Sql & ",tb1.H3183 as tb1_H3183"
        Sql = Sql & ",tb1.H3187 as tb1_H3187"
        Sql = Sql & ",tb1.H4181 as tb1_H4181"
        Sql = Sql & ",tb1.H4183 as tb1_H4183"
        Sql = Sql & ",tb1.H4187 as tb1_H4187"
        Sql = Sql & ",tb1.H4201 as tb1_H4201"
        Sql = Sql & ",tb1.H4203 as tb1_H4203"
        Sql = Sql & ",tb1.H4207 as tb1_H4207"
        Sql = Sql & ",tb1.H1191 as tb1_H1191"
        Sql = Sql & ",tb1.H2191 as tb1_H2191"
        Sql = Sql & ",tb1.H3191 as tb1_H3191"
        Sql = Sql & ",tb1.H4191 as tb1_H4191"
        Sql = Sql & ",tb1.H5191 as tb1_H5191"
        Sql = Sql & " from HENY08022 as tb1"
        ' NENDO is compared as a quoted string while TCD and HCD are compared as unquoted numbers,
        ' and the Refer2 conditions below follow the same pattern.
        Sql = Sql & "  where tb1.NENDO = " & " '" & CStr(FiscalYear) & "' "
        Sql = Sql & " and  tb1.TCD = " & " " & CStr(PrefectureNumber) & " "
        ' gikbn1 is inlined as a literal, so the database evaluates "0 = 0" or "1 = 1", switching
        ' one branch of the OR on and the other off.
        Sql = Sql & " and  ((tb1.HCD = " & " " & CStr(InsurerNumber) & " " & " and   " & CStr(gikbn1) & " = 0)"
        ' The subquery is correlated to each tb1 row by its TCD and HCD.
        Sql = Sql & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1"
        Sql = Sql & "  and   " & CStr(gikbn1) & "= 1))"   'SELか協会あり
        ' This range applies in both gikbn1 modes, so an InsurerNumber outside 300 to 887 yields
        ' no rows.
        Sql = Sql & "  and  tb1.HCD between 300 and 887 "

        Try
            Dr1 = _database.ExecuteSql2(Sql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If (Dr1.HasRows) = True Then

                While Dr1.Read()

                    Dim 人数_60歳前_申請_I, 人数_60歳前_申請_KUM As Decimal
                    Dim 件数_60歳前_申請_I, 件数_60歳前_申請_KUM As Decimal
                    Dim 給付額_60歳前_申請_I, 給付額_60歳前_申請_KUM As Decimal

                    人数_60歳前_申請_I = Refer2("HENY08021",
                    "H1181",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")
                    件数_60歳前_申請_I = Refer2("HENY08021",
                    "H1183",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")
                    給付額_60歳前_申請_I = Refer2("HENY08021",
                    "H1187",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")

                    人数_60歳前_申請_KUM = Refer2("HENY08021",
                    "H2181",
                   "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")
                    件数_60歳前_申請_KUM = Refer2("HENY08021",
                   "H2183",
                   "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")
                    給付額_60歳前_申請_KUM = Refer2("HENY08021",
                    "H2187",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")

                    ' These come from the current row's own columns; CDec throws on a DBNull
                    ' value, which would end the method through the Catch.
                    Dim 人数_60歳前_適用_I, 人数_60歳前_適用_KUM As Decimal
                    Dim 件数_60歳前_適用_I, 件数_60歳前_適用_KUM As Decimal
                    Dim 給付額_60歳前_適用_I, 給付額_60歳前_適用_KUM As Decimal

                    人数_60歳前_適用_I = CDec(Dr1("tb1_H3181"))
                    件数_60歳前_適用_I = CDec(Dr1("tb1_H3183"))
                    給付額_60歳前_適用_I = CDec(Dr1("tb1_H3187"))

                    人数_60歳前_適用_KUM = CDec(Dr1("tb1_H4181"))
                    件数_60歳前_適用_KUM = CDec(Dr1("tb1_H4183"))
                    給付額_60歳前_適用_KUM = CDec(Dr1("tb1_H4187"))

                    Dim 人数_当年度累計_申請_I As Decimal

                    人数_当年度累計_申請_I = Refer2("HENY072",
                    "H0351",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")

                    Dim 件数_当年度累計_申請_I As Decimal
                    件数_当年度累計_申請_I = Refer2("HENY072",
                    "H0352",
                   "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")

                    Dim 人数_当年度累計_適用_I As Decimal
                    人数_当年度累計_適用_I = Refer2("HENY072",
                    "H0353",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")

                    Dim 件数_当年度累計_適用_I As Decimal
                    件数_当年度累計_適用_I = Refer2("HENY072",
                    "H0354",
                    "NENDO = '" & Dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Dr1("tb1_TCD") & " And " & "HCD" & " = " & Dr1("tb1_HCD"), "")


                    ' Each row gets its own UPDATE statement, built from the values just read and
                    ' targeted by PKSEQ.
                    SqlW = "UPDATE" & " " & "HENY08022" & " SET "

                    ' H4201, H4203 and H4207 each add the same four sources for one measure; for
                    ' example, 人数 values of 2, 3, 4 and 5 give H4201 = 14.
                    SqlW = SqlW & " H4201 = " & " " & CStr(人数_60歳前_申請_I + 人数_60歳前_申請_KUM + 人数_60歳前_適用_I + 人数_60歳前_適用_KUM)

                    SqlW = SqlW & ",H4203 = " & " " & CStr(件数_60歳前_申請_I + 件数_60歳前_申請_KUM + 件数_60歳前_適用_I + 件数_60歳前_適用_KUM)

                    SqlW = SqlW & ",H4207 = " & " " & CStr(給付額_60歳前_申請_I + 給付額_60歳前_申請_KUM + 給付額_60歳前_適用_I + 給付額_60歳前_適用_KUM)

                    ' H1191 through H4191 copy the four HENY072 values unchanged.
                    SqlW = SqlW & ",H1191 = " & " " & CStr(人数_当年度累計_申請_I)
                    SqlW = SqlW & ",H2191 = " & " " & CStr(件数_当年度累計_申請_I)
                    SqlW = SqlW & ",H3191 = " & " " & CStr(人数_当年度累計_適用_I)

                    SqlW = SqlW & ",H4191 = " & " " & CStr(件数_当年度累計_適用_I)
                    ' H5191 totals those four copied values, mixing 人数 and 件数; values of 1, 2, 3
                    ' and 4 give 10.
                    SqlW = SqlW & ",H5191 = " & " " & CStr(人数_当年度累計_申請_I + 件数_当年度累計_申請_I + 人数_当年度累計_適用_I + 件数_当年度累計_適用_I)

                    SqlW += " where PKSEQ = " & Dr1("tb1_PKSEQ") & ";"

                    ' The UPDATE runs while Dr1 is still open on the same table's result set.
                    _database.ExecuteSql(SqlW)

                End While  ' Dr1.Read() 
            End If '  (Dr1.HasRows) = True Then
            H0702更5 = True
            Exit Function
        Catch ex As Exception
            ' Wraps any failure with the method name prefixed to the message and keeps the
            ' original as InnerException; rows already updated before the failure are not undone
            ' here.
            Throw New Exception("H0702更5 " + ex.Message, ex)
        Finally
            ' Runs after success (including Exit Function) and after failure, so the reader is
            ' released on every path.
            If Dr1 IsNot Nothing Then
                Dr1.Dispose()
            End If
        End Try
    End Function  '  H0702更5  

End Class
