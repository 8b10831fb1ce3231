Option Explicit On   'プロジェクトのプロパティで設定も可能

Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports System.Data.Odbc
Imports System.Web.UI
Imports System

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Web

Partial Public Class ClsKousinH

    ''' <summary>
    ''' These three fields are concatenated into the WHERE clause of every query in this class, so
    ''' they must be set before any update method runs. FiscalYear is inserted in its default string
    ''' form inside quotes, and the two numbers are inserted unquoted.
    ''' </summary>
    Public PrefectureNumber As Integer
    Public InsurerNumber As Integer
    Public FiscalYear As Date
    ''' <summary>
    ''' Declared as Object, so ExecuteSql2 (a query returning a reader) and ExecuteSql (a statement)
    ''' are bound at run time. A wrong name or signature only fails when the call is reached.
    ''' </summary>
    Private _database As Object

#Region "H083F更T"
    ''' <summary>
    ''' Returns True once every matching record has been updated. Any error is rethrown with the
    ''' method name prefixed, so this never returns False.
    ''' </summary>
    Public Function H083F更T() As Boolean
        Dim sr As OdbcDataReader = Nothing
        H083F更T = False

        Dim sql As String
        Dim sqlup As String

        sql = "select "
        sql = sql + " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql + ",tb1.H0001 as tb1_H0001"
        sql = sql + ",tb1.DIV as tb1_DIV"
        sql = sql + ",tb1.NENDO as tb1_NENDO"
        sql = sql + ",tb1.TCD as tb1_TCD"
        sql = sql + ",tb1.HCD as tb1_HCD"
        sql = sql + ",tb1.H0002 as tb1_H0002"
        sql = sql + ",tb1.H0003 as tb1_H0003"
        sql = sql + ",tb1.H0004 as tb1_H0004"
        sql = sql + ",tb1.H0017 as tb1_H0017"
        ' Unlike H083F更1, this filter ignores 保険者マスタ.SEL and reads only the one insurer in
        ' InsurerNumber.
        sql = sql + " from HENY09F31 as tb1"
        sql = sql + "  where tb1.NENDO =  '" & FiscalYear & "'" & _
                    "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
                    "  and  tb1.HCD =  " & InsurerNumber.ToString
        Try
            sr = _database.ExecuteSql2(sql)
            If sr.HasRows() Then
                Do While sr.Read
                    ' DIV is compared as text in four bands of nine: 01–09 and 19–27 read CD1n,
                    ' and 10–18 and 28–36 read CD2n, where n is DIV minus 0, 18, 9 or 27. For
                    ' example, DIV "20" gives 20 − 18 = 2 and reads CD12. The lookup row has DIV
                    ' 3, and any other DIV leaves the code empty.
                    Dim h0001 As String
                    'H0001 -- 地単コード
                    h0001 = If(sr("tb1_DIV") >= "01" And sr("tb1_DIV") <= "09", _
                                          Refer("地単コード", "CD1" & (sr("tb1_DIV") - 0), "NENDO = '" & sr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & sr("tb1_TCD") & " And " & "HCD" & " = " & sr("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "3", ""), _
                                     If(sr("tb1_DIV") >= "10" And sr("tb1_DIV") <= "18", _
                                          Refer("地単コード", "CD2" & (sr("tb1_DIV") - 9), "NENDO = '" & sr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & sr("tb1_TCD") & " And " & "HCD" & " = " & sr("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "3", ""), _
                                     If(sr("tb1_DIV") >= "19" And sr("tb1_DIV") <= "27", _
                                          Refer("地単コード", "CD1" & (sr("tb1_DIV") - 18), "NENDO = '" & sr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & sr("tb1_TCD") & " And " & "HCD" & " = " & sr("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "3", ""), _
                                     If(sr("tb1_DIV") >= "28" And sr("tb1_DIV") <= "36", _
                                          Refer("地単コード", "CD2" & (sr("tb1_DIV") - 27), "NENDO = '" & sr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & sr("tb1_TCD") & " And " & "HCD" & " = " & sr("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "3", ""), _
                                     ""))))
                    sqlup = "UPDATE HENY09F31 SET "
                    sqlup = sqlup + " H0001 =  '" & Replace(h0001, "'", "''") & "'"
                    ' Mid tolerates short input, so an empty or one-character code stores empty
                    ' H0002 to H0004 instead of throwing as Substring would.
                    Dim h0002 As String
                    'H0002 -- 方法コード
                    h0002 = Mid(h0001, 2, 2)
                    sqlup = sqlup + ",H0002 =  '" & Replace(h0002, "'", "''") & "'"

                    Dim h0003 As String
                    'H0003 -- 口径コード
                    h0003 = Mid(h0001, 4, 2)
                    sqlup = sqlup + ",H0003 =  '" & Replace(h0003, "'", "''") & "'"

                    Dim h0004 As String
                    'H0004 -- 附表事業名コード
                    h0004 = Mid(h0001, 6, 2)
                    ' The following H0017 lookup puts the unescaped h0001 inside quotes, so a code
                    ' containing a quote changes that SQL.
                    sqlup = sqlup + ",H0004 =  '" & Replace(h0004, "'", "''") & "'"

                    '特別調整率
                    'sql文作成
                    'H0017 -- 調整率
                    sqlup = sqlup + ",H0017 =  " & _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & sr("tb1_NENDO") & "'" & " And " & "区分" & " = " &
                    "1" & " And " & "CD" & " = " & "'" & h0001 & "'", ""), 4, enmRoundType.ROUND_OFF)
                    ' Each record is updated on its own, keyed by PKSEQ.
                    sqlup = sqlup + " where PKSEQ = " & sr("tb1_PKSEQ") & ";"
                    ' The update changes no column used by the selection filter, so the open
                    ' reader's row set stays the same.
                    _database.ExecuteSql(sqlup)
                Loop
            End If
            ' Also reached when no rows match, so True means only that no statement failed.
            H083F更T = True
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as the inner exception, while the method name is
            ' prefixed to the message.
            Throw New Exception("H083F更T " + ex.Message, ex)
        Finally
            ' This runs on success, on the early Exit Function, and on error alike.
            If sr IsNot Nothing Then sr.Dispose()
        End Try

    End Function
#End Region

End Class
