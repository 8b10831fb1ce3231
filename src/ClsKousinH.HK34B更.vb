' Recomputes ten columns of each HENK03B row selected for the current fiscal year and prefecture,
' using values looked up in HENY01 and HENY08032. A reader over HENK03B drives the loop. For each
' row, Refer2 is called once per column with a NENDO/TCD/HCD condition built from that row, and
' the results are joined into one UPDATE keyed by PKSEQ. FiscalYear, PrefectureNumber and
' InsurerNumber are class state and must be set before the call.
Option Strict Off
Imports System.Data.SqlClient

Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    '***********************************************************************************
    '   機能      : HK34B保険者特定健診法定報告情報データを更新
    '   返り値    : True            　  ：正常終了
    '               False           　  ：異常終了
    '***********************************************************************************
    Public Function HK34B更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so that Finally can dispose it even when ExecuteSql2 throws.
        Dim cmd As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim sSQL As String

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H0011 as tb1_H0011"
        strSQL = strSQL & ",tb1.H0012 as tb1_H0012"
        strSQL = strSQL & ",tb1.H0041 as tb1_H0041"
        strSQL = strSQL & ",tb1.H0042 as tb1_H0042"
        strSQL = strSQL & ",tb1.H0061 as tb1_H0061"
        strSQL = strSQL & ",tb1.H0062 as tb1_H0062"
        strSQL = strSQL & ",tb1.H0071 as tb1_H0071"
        strSQL = strSQL & ",tb1.H0072 as tb1_H0072"
        strSQL = strSQL & ",tb1.H0081 as tb1_H0081"
        strSQL = strSQL & ",tb1.H0082 as tb1_H0082"
        strSQL = strSQL & " from HENK03B as tb1"


        ' gikbn1 picks the mode: 0 keeps only rows whose HCD equals InsurerNumber, 1 keeps rows
        ' whose insurer master SEL is 1, and any other value matches nothing. For example, with
        ' gikbn1 = 0 and InsurerNumber = 350, only HCD 350 is read. Either way HCD must lie within
        ' 300..887.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " _
& " and  tb1.TCD =  " & PrefectureNumber.ToString _
& "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
& "  and   " & gikbn1.ToString _
& " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
& " = 1 " _
& " and   " & gikbn1.ToString _
& "= 1)) " _
& " and  tb1.HCD between 300 and 887 "

        Try
            cmd = _database.ExecuteSql2(strSQL)

            'レコード対象のレコード
            If cmd.HasRows Then
                ' Each UPDATE is run while this reader is still open, so the connection behind
                ' _database must allow that.
                Do While cmd.Read()

                    sSQL = "UPDATE HENK03B SET "
                    ' Each Refer2 result is concatenated straight into the SQL text, so it has to
                    ' form a valid SQL expression. The H0011 lookup passes the expression
                    ' H0071+H0075 rather than a single column.
                    sSQL += " H0011 =  " & Refer2("HENY01", "H0071+H0075", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0012 =  " & Refer2("HENY01", "H0091", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0041 =  " & Refer2("HENY01", "H0053", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0042 =  " & Refer2("HENY01", "H0061", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0061 =  " & Refer2("HENY01", "H0074", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0062 =  " & Refer2("HENY01", "H0121", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    ' Only H0071 and H0072 are taken from HENY08032; the other eight columns come
                    ' from HENY01.
                    sSQL += ",H0071 =  " & Refer2("HENY08032", "H5413", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0072 =  " & Refer2("HENY08032", "H5383", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0081 =  " & Refer2("HENY01", "H0073", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    sSQL += ",H0082 =  " & Refer2("HENY01", "H0141", "NENDO = '" & cmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cmd("tb1_TCD") & " And " & "HCD" & " = " & cmd("tb1_HCD"), "")
                    ' The update targets the single row by its PKSEQ, not by NENDO/TCD/HCD.
                    sSQL += " where PKSEQ = " & cmd("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sSQL)

                Loop

            End If

            ' Also reached when no rows match, so True only means no exception occurred.
            HK34B更 = True

            Exit Function
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so callers never see False returned.
            Throw New Exception("HK34B更 " & ex.Message, ex)

        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try

    End Function

End Class
