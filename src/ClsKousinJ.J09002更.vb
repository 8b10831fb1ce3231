' Recalculates the report-value columns of the JISY10 rows selected for the current FiscalYear and
' PrefectureNumber, one row at a time. J09002更 reads the matching rows, then fetches each row's
' source figures from JISY06, JISY07001, JISY07002, JISY0812A and JISY08A through Refer2. It
' derives sums, a truncated 32% share and a ratio from those figures and writes everything back
' with one UPDATE per row, keyed on PKSEQ. It relies on the instance state FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _common being set before the call.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.Caching
Imports System.Xml.Serialization
Imports BRINOVAN.ClsComFunc

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms
Imports BRINOVAN.ClsCmTD

Partial Public Class ClsKousinJ

  ' クラスオブジェクト 

  ' DBオブジェクト 

  '年度

#Region "12-2-1 結果集計"
  '----------------------------------------------------------------------
  Public Function J09002更(gikbn1 As Integer) As Boolean
    '----------------------------------------------------------------------
    '   機能      :年度、事業体番号に紐つく帳票情報（JISY10）の更新を行う
    '
    '   返り値    :True = 正常終了、False = ???
    '               :とりあえず失敗しないことにしているので
    '               :正常終了時しか返さない？
    '   機能説明  :
    '
    '   備考      :
    '
    '----------------------------------------------------------------------

    Dim dr As OdbcDataReader = Nothing
    ' Used only to build the message of the rethrown exception.
    Dim msg As String

    ' Set to True only after the loop ends; because the Catch rethrows, the function either
    ' returns True or throws and never returns False.
    Dim ret As Boolean = False
    Dim sql As String

    Dim csel As String

    'J09-01表
    Dim J0051 As Decimal
    Dim J0061 As Decimal

    Dim J0211 As Decimal
    Dim J0221 As Decimal

    Dim J0311 As Decimal
    Dim J0321 As Decimal

    Dim J0511 As Decimal
    Dim J0521 As Decimal

    'J09-13(2)表
    Dim J0191 As Decimal
    Dim J0192 As Decimal
    Dim J0193 As Decimal

    Dim J0261 As Decimal
    Dim J0262 As Decimal

    Dim J0331 As Decimal
    Dim J0332 As Decimal
    Dim J0333 As Decimal

    Dim J0361 As Decimal
    Dim J0362 As Decimal

    Dim J0531 As Decimal
    Dim J0532 As Decimal
    Dim J0533 As Decimal

    Dim J0561 As Decimal
    Dim J0562 As Decimal

    ' Each column is aliased with a tb1_ prefix, and the loop reads the values through those
    ' aliases (for example dr("tb1_NENDO")), so the aliases and the reads must change together.
    sql = "select "
    sql = sql & " tb1.PKSEQ as tb1_PKSEQ"         'PKSEQ
    sql = sql & ",tb1.NENDO as tb1_NENDO"         '年度
    sql = sql & ",tb1.TUKI as tb1_TUKI"           '月
    sql = sql & ",tb1.TCD as tb1_TCD"             '都道府県番号
    sql = sql & ",tb1.HCD as tb1_HCD"             '保険者番号
    sql = sql & ",tb1.DIV as tb1_DIV"             '区分
    sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"       'チェックキー
    sql = sql & ",tb1.J0051 as tb1_J0051"
    sql = sql & ",tb1.J0061 as tb1_J0061"
    sql = sql & ",tb1.J0071 as tb1_J0071"
    sql = sql & ",tb1.J0211 as tb1_J0211"
    sql = sql & ",tb1.J0221 as tb1_J0221"
    sql = sql & ",tb1.J0231 as tb1_J0231"
    sql = sql & ",tb1.J0232 as tb1_J0232"
    sql = sql & ",tb1.J0233 as tb1_J0233"
    sql = sql & ",tb1.J0261 as tb1_J0261"
    sql = sql & ",tb1.J0262 as tb1_J0262"
    sql = sql & ",tb1.J0311 as tb1_J0311"
    sql = sql & ",tb1.J0321 as tb1_J0321"
    sql = sql & ",tb1.J0331 as tb1_J0331"
    sql = sql & ",tb1.J0332 as tb1_J0332"
    sql = sql & ",tb1.J0333 as tb1_J0333"
    sql = sql & ",tb1.J0361 as tb1_J0361"
    sql = sql & ",tb1.J0362 as tb1_J0362"
    sql = sql & ",tb1.J0511 as tb1_J0511"
    sql = sql & ",tb1.J0521 as tb1_J0521"
    sql = sql & ",tb1.J0531 as tb1_J0531"
    sql = sql & ",tb1.J0532 as tb1_J0532"
    sql = sql & ",tb1.J0533 as tb1_J0533"
    sql = sql & ",tb1.J0561 as tb1_J0561"
    sql = sql & ",tb1.J0562 as tb1_J0562"
    sql = sql & " from JISY10 as tb1"
    ' NENDO is compared as a quoted string, while TCD and HCD are concatenated as unquoted
    ' numbers.
    sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
    sql = sql & " and  tb1.TCD = " & " " & Me.PrefectureNumber.ToString & " "
    '保険者引数がある場合は保険者集計になるので
    '保険者のIF文を追加する
    sql = sql & " and  ("
    ' gikbn1 chooses the scope: 0 keeps only the rows of InsurerNumber, and 1 keeps every insurer
    ' in the prefecture whose 保険者マスタ SEL is 1. With gikbn1 = 0 the second branch becomes "0= 1"
    ' and is always false. Any other value matches neither branch, so no rows are read and the
    ' function still returns True.
    sql = sql & "(tb1.HCD = " & " " & Me.InsurerNumber.ToString & "  and " & "  " & gikbn1.ToString & " = 0)"
    sql = sql & " or "
    sql = sql & "( "
    ' Correlated subquery that looks up SEL for the current row's TCD and HCD and compares it with
    ' 1.
    sql = sql & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1"
    sql = sql & "  and " & "  " & gikbn1.ToString & "= 1)" '''H29INSERT
    sql = sql & ")"

    ' Independent of gikbn1, only insurer numbers 1 to 299 and DIV 1 are processed.
    sql = sql & "  and  tb1.HCD between 001 and 299 "
    sql = sql & " and  DIV = 01 "

    Try

      dr = _database.ExecuteSql2(sql)

      ' With no matching rows, nothing is updated and the method falls through to return True.
      If dr.HasRows Then
        Do While dr.Read = True

          ' Refer2 is given the column expression "J0151-J0154", so J0051 takes the difference of
          ' those two JISY06 columns for the same year, prefecture, insurer and DIV.
          J0051 = Refer2("JISY06", "J0151-J0154", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                                " And " & "DIV" & " = " & "01", "")
          J0061 = Refer2("JISY06", "J0162", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                                " And " & "DIV" & " = " & "01", "")
          J0211 = Refer2("JISY07001", "J2215", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")
          J0221 = Refer2("JISY07002", "J2191", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")
          ' The JISY0812A and JISY08A lookups, here and at J0333, J0232 and J0332, filter only on
          ' NENDO, TCD and HCD and have no DIV condition.
          J0191 = Refer2("JISY0812A", "J0192", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD"), "")
          J0261 = Refer2("JISY07001", "J2221", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")

          J0311 = Refer2("JISY07002", "J3215", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")
          J0321 = Refer2("JISY07002", "J3191", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")
          J0333 = Refer2("JISY08A", "J0192", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD"), "")
          J0361 = Refer2("JISY07002", "J3221", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")
          J0511 = Refer2("JISY07002", "J5215", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")
          J0521 = Refer2("JISY07002", "J5191", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD") & _
                                               " And " & "DIV" & " = " & "01", "")

          ' 32% truncated to an integer. For example, J0261 = 1000 gives 320, and J0261 = 1001
          ' gives 320.32, which becomes 320.
          J0262 = _common.Round(J0261 * 32 / 100, 0, enmRoundType.ROUND_DOWN)
          J0362 = _common.Round(J0361 * 32 / 100, 0, enmRoundType.ROUND_DOWN)
          ' J0531 and J0533 must be computed before the SQL is built because the J0532 ratio below
          ' uses them; the SET clauses then add the same values again.
          J0531 = J0511 + J0521
          J0533 = J0191 + J0333

          ' Each UPDATE embeds the Decimal values by string concatenation, so the text depends on
          ' how they convert to strings.
          sql = "UPDATE JISY10 SET "

          sql = sql & " J0051 =  " & J0051
          sql = sql & ",J0061 =  " & J0061
          ' J0071, J0231 and J0331 are summed inline and not kept in variables.
          sql = sql & ",J0071 =  " & J0051 + J0061
          sql = sql & ",J0211 =  " & J0211
          sql = sql & ",J0221 =  " & J0221
          sql = sql & ",J0231 =  " & J0211 + J0221
          ' J0232 and J0332 are fetched with Refer2 directly inside the SQL text and not stored.
          sql = sql & ",J0232 =  " & Refer2("JISY0812A", "J0193", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD"), "")
          sql = sql & ",J0233 =  " & J0191
          sql = sql & ",J0261 =  " & J0261
          sql = sql & ",J0262 =  " & J0262
          sql = sql & ",J0311 =  " & J0311
          sql = sql & ",J0321 =  " & J0321
          sql = sql & ",J0331 =  " & J0311 + J0321
          sql = sql & ",J0332 =  " & Refer2("JISY08A", "J0193", "NENDO = '" & dr("tb1_NENDO") & "'" & _
                                               " And " & "TCD" & " = " & dr("tb1_TCD") & _
                                               " And " & "HCD" & " = " & dr("tb1_HCD"), "")
          sql = sql & ",J0333 =  " & J0333
          sql = sql & ",J0361 =  " & J0361
          sql = sql & ",J0362 =  " & J0362
          sql = sql & ",J0511 =  " & J0511
          sql = sql & ",J0521 =  " & J0521
          sql = sql & ",J0531 =  " & J0511 + J0521
          ' Ratio J0533 / J0531 rounded to 8 decimal places, with 0 written when J0531 is zero so
          ' the division is never attempted. For example, 5 / 3 gives 1.66666667.
          sql = sql & ",J0532 =  " & If(J0531 = 0, 0, _common.Round(J0533 / J0531, 8, enmRoundType.ROUND_OFF))
          sql = sql & ",J0533 =  " & J0191 + J0333
          ' J0561 and J0562 combine the two tables' values: the base amounts, and then their
          ' truncated 32% shares.
          sql = sql & ",J0561 =  " & J0261 + J0361
          sql = sql & ",J0562 =  " & J0262 + J0362

          ' PKSEQ from the selected row makes each UPDATE target exactly that row. The UPDATE runs
          ' while the reader is still open.
          sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
          _database.ExecuteSql(sql)

        Loop ' For dr

      End If

      ret = True

    Catch ex As Exception
      ' Prefixes the method name and keeps the original exception as the inner exception.
      msg = "J09002更 " & ex.Message
      Throw New Exception(msg, ex)
    Finally
      ' Disposes the reader on both the success path and the failure path.
      If dr IsNot Nothing Then
        dr.Dispose()
      End If
    End Try
    ' Reached only on success, so the value returned is True.
    Return ret

  End Function

#End Region


End Class
