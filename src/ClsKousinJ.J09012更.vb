' Recomputes the summary columns of JISY101 rows for one fiscal year and prefecture from figures
' held in other tables. A SELECT picks the target rows. Then, for each row, Refer2 pulls source
' values from JISY07011, JISY07012, JISY0812A, JISY08A and JISY061, matched on that row's NENDO,
' TCD and HCD. The values are written back with one UPDATE per row, keyed on PKSEQ. FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _common belong to the partial class and must be
' set before the call.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '*********************************************************************************
    '処理名　：JISY101 集計項目更新
    '
    '戻り値　：True=成功、False=失敗
    '
    '*********************************************************************************
    Public Function J09012更(gikbn1 As Integer) As Boolean
        ' SQL first holds the selection query and is then reused to build each row's UPDATE
        ' statement.
        Dim SQL As String
        Dim DR As OdbcDataReader
        Dim WK_J2215 As Decimal
        Dim WK_J2191 As Decimal
        Dim WK_J0192 As Decimal
        Dim WK_J3215 As Decimal
        Dim WK_J3191 As Decimal
        Dim WK_J0193 As Decimal
        Dim WK_J5215 As Decimal
        Dim WK_J5191 As Decimal
        Dim WK_J0151_J0154 As Decimal
        Dim WK_J0162 As Decimal
        Dim WK_J5215_J5191 As Decimal 'J5215 + J5191
        Dim WK_J0192_J0193_J0194 As Decimal 'WK_J0192 + WK_J0193
        ' False is only the starting value; any error leaves through the rethrow in the Catch
        ' block rather than as a False return.
        J09012更 = False
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0211 as tb1_J0211"
        SQL = SQL & ",tb1.J0221 as tb1_J0221"
        SQL = SQL & ",tb1.J0231 as tb1_J0231"
        SQL = SQL & ",tb1.J0232 as tb1_J0232"
        SQL = SQL & ",tb1.J0233 as tb1_J0233"
        SQL = SQL & ",tb1.J0311 as tb1_J0311"
        SQL = SQL & ",tb1.J0321 as tb1_J0321"
        SQL = SQL & ",tb1.J0331 as tb1_J0331"
        SQL = SQL & ",tb1.J0332 as tb1_J0332"
        SQL = SQL & ",tb1.J0333 as tb1_J0333"
        SQL = SQL & ",tb1.J0511 as tb1_J0511"
        SQL = SQL & ",tb1.J0521 as tb1_J0521"
        SQL = SQL & ",tb1.J0531 as tb1_J0531"
        SQL = SQL & ",tb1.J0532 as tb1_J0532"
        SQL = SQL & ",tb1.J0533 as tb1_J0533"
        SQL = SQL & ",tb1.J0051 as tb1_J0051"
        SQL = SQL & ",tb1.J0061 as tb1_J0061"
        SQL = SQL & ",tb1.J0071 as tb1_J0071"
        SQL = SQL & " from JISY101 as tb1"
        ' gikbn1 is written into the SQL as a literal, so it chooses the branch. With 0, "0 = 0"
        ' holds and only the row for InsurerNumber matches. With 1, "1= 1" holds and every insurer
        ' whose 保険者マスタ SEL is 1 matches. Any other value satisfies neither branch, so no rows are
        ' selected. Both branches are further limited to HCD 300 to 887 and DIV 01.
        SQL = SQL & "  where" _
         & " tb1.NENDO = " & " '" & FiscalYear & "'" _
         & " " & " and" _
         & " " & " tb1.TCD =  " & PrefectureNumber.ToString _
         & " " & " and" _
         & "  (" _
         & "(" _
         & "tb1.HCD =  " & InsurerNumber.ToString _
         & " " & " and" _
         & "   " & gikbn1.ToString & " = 0" _
         & ")" _
         & " or " _
         & "(" _
         & " (select SEL from 保険者マスタ where " _
         & " TCD" & " = tb1" & "." & "TCD" _
         & " " & " and" _
         & "  HCD =" & " tb1.HCD" _
         & ")" & "  = 1" _
         & " " & " and" _
         & "   " & gikbn1.ToString & "= 1" _
         & ")" _
         & ")" _
         & " " & " and" _
         & " " & " tb1.HCD between 300 and 887" _
         & " " & " and" _
         & " " & " tb1.DIV = 01 "
        Try
            DR = _database.ExecuteSql2(SQL)
            ' When no row matches, the loop is skipped and the method still reports success.
            If DR.HasRows Then
                While DR.Read()
                    ' Every lookup is keyed on the current row's NENDO, TCD and HCD. The JISY0812A
                    ' and JISY08A lookups add no DIV condition, while the others require DIV 01.
                    WK_J2215 = Refer2("JISY07011", "J2215", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    WK_J2191 = Refer2("JISY07012", "J2191", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    WK_J0192 = Refer2("JISY0812A", "J0192", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD"), "")
                    WK_J3215 = Refer2("JISY07012", "J3215", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    WK_J3191 = Refer2("JISY07012", "J3191", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    WK_J0193 = Refer2("JISY08A", "J0192", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD"), "")
                    WK_J5215 = Refer2("JISY07012", "J5215", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    WK_J5191 = Refer2("JISY07012", "J5191", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    ' "J0151-J0154" is passed to Refer2 as the column argument exactly as written.
                    WK_J0151_J0154 = Refer2("JISY061", "J0151-J0154", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    WK_J0162 = Refer2("JISY061", "J0162", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    '編集項目
                    WK_J5215_J5191 = WK_J5215 + WK_J5191
                    WK_J0192_J0193_J0194 = WK_J0192 + WK_J0193
                    SQL = "UPDATE JISY101 SET "
                    SQL = SQL & " " & "J0211" & " = " & " " & WK_J2215 & ""
                    SQL = SQL & "," & "J0221" & " = " & " " & WK_J2191 & ""
                    ' J0231 is the total of the two values written to J0211 and J0221. J0331 and
                    ' J0071 follow the same pattern for their groups.
                    SQL = SQL & "," & "J0231" & " = " & " " & WK_J2215 + WK_J2191 & ""
                    ' The J0193 value is fetched here rather than held in a variable. It is
                    ' rounded to 8 decimal places with ROUND_OFF before it is written.
                    SQL = SQL & "," & "J0232" & " = " & " " & _common.Round(Refer2("JISY0812A", "J0193", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD"), ""), 8, enmRoundType.ROUND_OFF) & ""
                    SQL = SQL & "," & "J0233" & " = " & " " & WK_J0192 & ""
                    SQL = SQL & "," & "J0311" & " = " & " " & WK_J3215 & ""
                    SQL = SQL & "," & "J0321" & " = " & " " & WK_J3191 & ""
                    SQL = SQL & "," & "J0331" & " = " & " " & WK_J3215 + WK_J3191 & ""
                    SQL = SQL & "," & "J0332" & " = " & " " & _common.Round(Refer2("JISY08A", "J0193", "NENDO = '" & DR.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR.Item("tb1_TCD") & " And " & "HCD" & " = " & DR.Item("tb1_HCD"), ""), 8, enmRoundType.ROUND_OFF) & ""
                    SQL = SQL & "," & "J0333" & " = " & " " & WK_J0193 & ""
                    SQL = SQL & "," & "J0511" & " = " & " " & WK_J5215 & ""
                    SQL = SQL & "," & "J0521" & " = " & " " & WK_J5191 & ""
                    SQL = SQL & "," & "J0531" & " = " & " " & WK_J5215_J5191 & ""
                    ' A zero denominator writes 0 instead of dividing. For example, J0192 30 plus
                    ' J0193 10 gives 40, and J5215 100 plus J5191 60 gives 160, so J0532 becomes
                    ' 0.25. If both J5215 and J5191 are 0, J0532 is 0.
                    SQL = SQL & "," & "J0532" & " = " & " " & If(WK_J5215_J5191 = 0, 0D, _common.Round(WK_J0192_J0193_J0194 / WK_J5215_J5191, 8, enmRoundType.ROUND_OFF)) & ""
                    SQL = SQL & "," & "J0533" & " = " & " " & WK_J0192_J0193_J0194 & ""
                    SQL = SQL & "," & "J0051" & " = " & " " & WK_J0151_J0154 & ""
                    SQL = SQL & "," & "J0061" & " = " & " " & WK_J0162 & ""
                    SQL = SQL & "," & "J0071" & " = " & " " & WK_J0151_J0154 + WK_J0162 & ""
                    ' PKSEQ comes from the row being read, so each UPDATE changes only the JISY101
                    ' row that supplied the keys.
                    SQL += " where PKSEQ = " & DR.Item("tb1_PKSEQ") & ";"
                    ' The UPDATE runs immediately, while the reader is still positioned on the
                    ' current row.
                    _database.ExecuteSql(SQL)
                End While
            End If
            ' Reached only after every selected row has been updated.
            J09012更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J09012更 " & ex.Message, ex)
        Finally
            ' DR stays Nothing if ExecuteSql2 threw before returning a reader, so it is checked
            ' before disposal.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try
    End Function
End Class
