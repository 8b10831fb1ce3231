' Refreshes selected rows of the HENK032B table for the current fiscal year and prefecture from
' the matching HENY012 figures. The rows are read through an ODBC data reader. For each row,
' several Refer2 lookups keyed by that row's NENDO, TCD and HCD supply the new values. A single
' UPDATE keyed by PKSEQ then writes those values back while the reader is still open. Errors are
' rethrown with the method name prefixed, and the reader is disposed on every path.
Option Strict Off
Imports System.Data.SqlClient

Imports System.Data.Odbc

Partial Public Class ClsKousinH

    Public Function HK35B更(gikbn1 As Integer) As Boolean

        '履歴テーブルの取得オブジェクト定義
        Dim dbList1 As System.Data.Odbc.OdbcDataReader = Nothing

        ' The function only returns normally once every row has been processed, and then it
        ' returns True; failures propagate as exceptions instead of a False result.
        HK35B更 = False

        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.H0011 as tb1_H0011"
        sql &= ",tb1.H0012 as tb1_H0012"
        sql &= ",tb1.H0031 as tb1_H0031"
        sql &= ",tb1.H0032 as tb1_H0032"
        sql &= ",tb1.H0051 as tb1_H0051"
        sql &= ",tb1.H0052 as tb1_H0052"
        sql &= ",tb1.H0061 as tb1_H0061"
        sql &= ",tb1.H0062 as tb1_H0062"
        sql &= ",tb1.H0071 as tb1_H0071"
        sql &= ",tb1.H0072 as tb1_H0072"
        sql &= ",tb1.H0091 as tb1_H0091"
        sql &= ",tb1.H0092 as tb1_H0092"
        sql &= " from HENK032B as tb1"
        sql &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 chooses the branch: with 0, "0 = 0" enables the own-insurer branch and "0 = 1"
        ' disables the master branch; with 1, only insurers whose 保険者マスタ SEL is 1 match; any other
        ' value matches no rows.
        sql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        sql &= " or ( (select SEL from 保険者マスタ" & " where  TCD = tb1.TCD " & " and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        ' The HCD range applies to both branches of the OR above.
        sql &= "  and  tb1.HCD between 300 and 887 "

        Try
            'データリーダー取得
            dbList1 = _database.ExecuteSql2(sql)
            ' With no matching rows, nothing is updated and the result is still True.
            If dbList1.HasRows Then
                'データリーダーに一致するデータがある場合
                '履歴テーブルの各レコードごとループ処理
                Do Until dbList1.Read = False

                    ' All HENY012 lookups use the current row's own NENDO, TCD and HCD as their
                    ' condition.
                    Dim gH0011 As Decimal = Refer2("HENY012" _
                , "H0061+H0065", "NENDO = " & "'" & dbList1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbList1("tb1_TCD") & " And " & "HCD" & " = " & dbList1("tb1_HCD"), "")
                    Dim gH0051 As Decimal = Refer2("HENY012", _
           "H0064", "NENDO = " & "'" & dbList1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbList1("tb1_TCD") & " And " & "HCD" & " = " & dbList1("tb1_HCD"), "")
                    Dim gH0071 As Decimal = Refer2("HENY012", _
           "H0063", "NENDO = " & "'" & dbList1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbList1("tb1_TCD") & " And " & "HCD" & " = " & dbList1("tb1_HCD"), "")
                    ' These three columns are written back with the values just read, so they keep
                    ' their current contents.
                    Dim gH0032 As Decimal = dbList1("tb1_H0032")
                    Dim gH0062 As Decimal = dbList1("tb1_H0062")
                    Dim gH0092 As Decimal = dbList1("tb1_H0092")

                    '更新処理
                    Dim updatesql As String = "UPDATE HENK032B SET "
                    updatesql &= " H0011 =  " & gH0011
                    updatesql &= ",H0012 =  " & Refer2("HENY012" _
                , "H0081", "NENDO = " & "'" & dbList1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbList1("tb1_TCD") & " And " & "HCD" & " = " & dbList1("tb1_HCD"), "")

                    ' H0031 receives the same H0061+H0065 figure as H0011.
                    updatesql &= ",H0031 =  " & gH0011
                    updatesql &= ",H0032 =  " & gH0032

                    updatesql &= ",H0051 =  " & gH0051
                    updatesql &= ",H0052 =  " & Refer2("HENY012" _
                , "H0121", "NENDO = " & "'" & dbList1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbList1("tb1_TCD") & " And " & "HCD" & " = " & dbList1("tb1_HCD"), "")


                    updatesql &= ",H0062 =  " & gH0062

                    updatesql &= ",H0071 =  " & gH0071
                    updatesql &= ",H0072 =  " & Refer2("HENY012" _
                , "H0141", "NENDO = " & "'" & dbList1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbList1("tb1_TCD") & " And " & "HCD" & " = " & dbList1("tb1_HCD"), "")


                    updatesql &= ",H0092 =  " & gH0092

                    ' Only the row just read is changed, located by its PKSEQ.
                    updatesql += " where PKSEQ = " & dbList1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(updatesql)

                Loop
            End If

            HK35B更 = True

        Catch ex As Exception
            ' The inner exception is kept, and the method name is prefixed to the message.
            Throw New Exception("HK35B更 " + ex.Message, ex)
        Finally
            If dbList1 IsNot Nothing Then
                dbList1.Dispose()
            End If
        End Try

        Return HK35B更
    End Function
End Class
