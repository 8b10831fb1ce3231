' Rebuilds the JISY07WK work table from JISY08F111 rows for the current fiscal year and
' prefecture. Each row's amounts are combined with its partner rows in JISY08F111 and JISY08F211.
' The single function clears the table and runs one filtered select. For every row it computes two
' net amounts, applies the row's rate to each with downward rounding, and inserts one work row. It
' relies on the class's FiscalYear, PrefectureNumber, InsurerNumber, _database, _common and Refer2
' members, and Option Strict Off lets reader values be added and concatenated through late
' binding.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
#Region "重複処理　総括表印刷"

    ''' <summary>
    ''' gikbn1 is written into the SQL as a literal. With 0 the query takes only the row whose HCD
    ''' equals InsurerNumber; with 1 it takes every insurer whose 保険者マスタ SEL is 1. Any other value
    ''' makes both branches false, so no rows are written.
    ''' </summary>
    Public Function J06032更31(ByVal gikbn1 As Integer) As Boolean

        Dim MyReader As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim bln As Boolean = False
        Dim jgn1 As Decimal
        Dim jgn2 As Decimal
        Dim txkgk As Decimal
        ' The table is cleared before the Try, so a failed select still leaves it empty and rows
        ' from an earlier run never mix with this one.
        _database.ExecuteSql("Delete From JISY07WK")

        sqlstr = "select "
        sqlstr = sqlstr & " tb1.NENDO as tb1_NENDO"
        sqlstr = sqlstr & ",tb1.TUKI as tb1_TUKI"
        sqlstr = sqlstr & ",tb1.TCD as tb1_TCD"
        sqlstr = sqlstr & ",tb1.HCD as tb1_HCD"
        sqlstr = sqlstr & ",tb1.DIV as tb1_DIV"
        sqlstr = sqlstr & ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr = sqlstr & ",tb1.J0001 as tb1_J0001"
        sqlstr = sqlstr & ",tb1.J0002 as tb1_J0002"
        sqlstr = sqlstr & ",tb1.J0003 as tb1_J0003"
        sqlstr = sqlstr & ",tb1.J0004 as tb1_J0004"
        sqlstr = sqlstr & ",tb1.J0010 as tb1_J0010"
        sqlstr = sqlstr & ",tb1.J0011 as tb1_J0011"
        sqlstr = sqlstr & ",tb1.J0014 as tb1_J0014"
        sqlstr = sqlstr & ",tb1.J0017 as tb1_J0017"
        sqlstr = sqlstr & " from JISY08F111 as tb1"
        ' DIV runs 01 to 18, and each such row is paired with DIV+18 in the same table and with
        ' DIV and DIV+18 in JISY08F211. A row qualifies when J0011 is nonzero in any of those four
        ' places, so it still appears if only a partner row has a value.
        sqlstr = sqlstr & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " _
                        & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and " _
                        & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " _
                        & "  " & gikbn1.ToString & " = 0) or " _
                        & "( " _
                        & "(select SEL from 保険者マスタ where " _
                                        & " TCD = tb1.TCD " _
                        & " and " _
                                        & " HCD = tb1.HCD)" _
                        & "  = 1 " _
                        & " and " _
                        & "  " & gikbn1.ToString & "= 1)) " _
                        & " and " _
                        & " tb1.J0010<>'' " _
                        & " and " _
                        & " tb1.HCD between 300 and 887 " _
                        & " and " _
                        & " tb1.DIV between 01 and 18 " _
                        & " and " _
                        & " (tb1.J0011<>0 " _
                        & " or " _
                        & " ( " _
                             & "(select J0011 from JISY08F111 where " _
                                    & " NENDO = tb1.NENDO " _
                             & " and " _
                                    & " TCD = tb1.TCD " _
                             & " and " _
                                    & " HCD = tb1.HCD " _
                             & " and " _
                                    & " DIV = tb1.DIV+18) <>0) " _
                             & " or  " _
                             & " (select J0011 from JISY08F211 where " _
                                    & " NENDO = tb1.NENDO " _
                             & " and " _
                                    & " TCD = tb1.TCD " _
                             & " and " _
                                    & " HCD = tb1.HCD " _
                             & " and " _
                                    & " DIV = tb1.DIV) <>0 " _
                             & " or  " _
                             & " (select J0011 from JISY08F211 where " _
                                    & " NENDO = tb1.NENDO " _
                             & " and " _
                                    & " TCD = tb1.TCD " _
                             & " and " _
                                    & " HCD = tb1.HCD " _
                             & " and " _
                                    & " DIV = tb1.DIV+18) <>0) "

        Try
            MyReader = _database.ExecuteSql2(sqlstr)

            ' With no matching rows the loop is skipped, the work table stays empty, and the
            ' function still returns True.
            If MyReader.HasRows Then
                While MyReader.Read

                    '新規
                    jgn1 = MyReader("tb1_J0011") - MyReader("tb1_J0014") _
                            + Refer2("JISY08F111", "J0011-J0014", "NENDO = '" & (MyReader("tb1_NENDO") & "").Replace("'", "''") & "'" & " And " _
                                         & "TCD" & " = " & MyReader("tb1_TCD") & " And " _
                                         & "HCD" & " = " & MyReader("tb1_HCD") & " And " _
                                         & "DIV" & " = " & (MyReader("tb1_DIV") + 18), "") + 0
                    '継続
                    jgn2 = Refer2("JISY08F211", "J0011-J0014", "NENDO = '" & (MyReader("tb1_NENDO") & "").Replace("'", "''") & "'" & " And " _
                                                 & "TCD" & " = " & MyReader("tb1_TCD") & " And " _
                                                 & "HCD" & " = " & MyReader("tb1_HCD") & " And " _
                                                 & "DIV" & " = " & MyReader("tb1_DIV"), "") _
                                + Refer2("JISY08F211", "J0011-J0014", "NENDO = '" & (MyReader("tb1_NENDO") & "").Replace("'", "''") & "'" & " And " _
                                                 & "TCD" & " = " & MyReader("tb1_TCD") & " And " _
                                                 & "HCD" & " = " & MyReader("tb1_HCD") & " And " _
                                                 & "DIV" & " = " & (MyReader("tb1_DIV") + 18), "") + 0

                    ' txkgk is the unrounded total of both groups. For example, F111 nets 1000-200
                    ' for DIV and 500-100 for DIV+18, so jgn1=1200. F211 nets 300 for DIV, and
                    ' with no other partner amounts jgn2=300, giving txkgk=1500.
                    txkgk = jgn1 + jgn2
                    Dim rate As Decimal = MyReader("tb1_J0017") + 0
                    ' Each group is multiplied by J0017 and rounded down on its own before
                    ' summing. At rate 0.9 the example gives 1080+270=1350. Rounding separately
                    ' can differ from rounding the total: jgn1=3, jgn2=3 and rate 0.5 give 1+1=2,
                    ' not 3.
                    Dim jg1 As Decimal = _common.Round(jgn1 * rate, 0, enmRoundType.ROUND_DOWN)
                    Dim jg2 As Decimal = _common.Round(jgn2 * rate, 0, enmRoundType.ROUND_DOWN)
                    Dim jg As Decimal = jg1 + jg2
                    ' The insert keeps the key and 共同端末 columns from the source row. The five
                    ' computed columns are filled by position from the values list further down.
                    sqlstr = "insert into JISY07WK("
                    '年度
                    sqlstr = sqlstr & "  NENDO"
                    '月
                    sqlstr = sqlstr & " ,TUKI"
                    '都道府県
                    sqlstr = sqlstr & " ,TCD"
                    '保険者
                    sqlstr = sqlstr & " ,HCD"
                    '用区分
                    sqlstr = sqlstr & " ,DIV"
                    '処理区分
                    sqlstr = sqlstr & " ,CHKKEY"
                    '共同端末
                    sqlstr = sqlstr & " ,J0001"
                    '共同端末
                    sqlstr = sqlstr & " ,J0002"
                    '共同端末
                    sqlstr = sqlstr & " ,J0003"
                    '共同端末
                    sqlstr = sqlstr & " ,J0004"
                    '支払見込件数
                    sqlstr = sqlstr & " ,J0040"
                    '金額
                    sqlstr = sqlstr & " ,J0041"
                    '給付率%
                    sqlstr = sqlstr & " ,J0042"
                    '充当額
                    sqlstr = sqlstr & " ,J0044"
                    '支払見込額
                    sqlstr = sqlstr & " ,J0045"
                    sqlstr = sqlstr & ")"
                    sqlstr = sqlstr & " values("
                    '年度
                    sqlstr = sqlstr & " '" & (MyReader("tb1_NENDO") & "").Replace("'", "''") & "'"
                    '月
                    sqlstr = sqlstr & "," & IIf(IsDBNull(MyReader("tb1_TUKI")), "null", "'" & (MyReader("tb1_TUKI") & "").Replace("'", "''") & "'")
                    '都道府県
                    sqlstr = sqlstr & "," & MyReader("tb1_TCD").ToString
                    '保険者
                    sqlstr = sqlstr & "," & MyReader("tb1_HCD").ToString
                    '用区分
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_DIV") & "").Replace("'", "''") & "'"
                    '処理区分
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_CHKKEY") & "").Replace("'", "''") & "'"
                    '共同端末
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_J0001") & "").Replace("'", "''") & "'"
                    '共同端末
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_J0002") & "").Replace("'", "''") & "'"
                    '共同端末
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_J0003") & "").Replace("'", "''") & "'"
                    '共同端末
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_J0004") & "").Replace("'", "''") & "'"
                    ' By position, J0040 takes J0010, J0041 takes txkgk, J0042 takes 0, J0044
                    ' takes J0017 and J0045 takes jg. The rate expression adds 0 before
                    ' concatenating because + binds tighter than &, which forces the reader value
                    ' to a number.
                    sqlstr = sqlstr & ",'" & (MyReader("tb1_J0010") & "").Replace("'", "''") & "'"
                    sqlstr = sqlstr & ",'" & txkgk & "'"
                    sqlstr = sqlstr & ",0"
                    '給付率
                    sqlstr = sqlstr & ",'" & MyReader("tb1_J0017") + 0 & "'"
                    '支払い見込み額
                    sqlstr = sqlstr & ",'" & jg & "'"
                    sqlstr = sqlstr & ");"

                    ' Each source row produces exactly one insert, issued while the reader is
                    ' still open on the select.
                    _database.ExecuteSql(sqlstr)

                End While
            End If

            ' True is set only after every row has been inserted. Any failure goes to the Catch
            ' instead, so callers see an exception rather than a False result.
            bln = True

        Catch ex As Exception
            ' The error is rethrown with the method name as a prefix and the original kept as the
            ' inner exception, so the caller can tell which processing step failed.
            Throw New Exception("J06032更31 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw, since it may be left open
            ' mid-read when an insert fails.
            If MyReader IsNot Nothing Then
                MyReader.Dispose()
            End If
        End Try

        Return bln
    End Function


#End Region
End Class
