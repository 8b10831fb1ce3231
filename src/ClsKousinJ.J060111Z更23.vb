' Copies rows from the work table JISY07WK into numbered slot columns of JISY07011 for one fiscal
' year and prefecture, issuing one UPDATE per matching joined row. The function builds a SELECT
' joining the two tables and reads it with an ODBC reader. For each row it turns the work row's
' DIV into a two-digit slot suffix, writes five text fields and three quantities into that slot,
' and stores each quantity multiplied by a rounded unit price. FiscalYear, PrefectureNumber,
' InsurerNumber, _database and _common are shared members of the partial class used here.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 個人･共通ファイル（個人情報更新)
    ''' </summary>
    Public Function J060111Z更23(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when
        ' ExecuteSql2 or a row update throws.
        Dim dR3 As OdbcDataReader = Nothing

        ' Stays False unless every selected row has been updated without an exception.
        J060111Z更23 = False

        Dim SQL As String = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        'tb1
        SQL += ",tb1.J200101 as tb1_J200101"
        SQL += ",tb1.J200102 as tb1_J200102"
        SQL += ",tb1.J200103 as tb1_J200103"
        SQL += ",tb1.J200104 as tb1_J200104"
        SQL += ",tb1.J200105 as tb1_J200105"
        SQL += ",tb1.J200106 as tb1_J200106"
        SQL += ",tb1.J200107 as tb1_J200107"
        SQL += ",tb1.J200108 as tb1_J200108"
        SQL += ",tb1.J200109 as tb1_J200109"
        SQL += ",tb1.J200201 as tb1_J200201"
        SQL += ",tb1.J200202 as tb1_J200202"
        SQL += ",tb1.J200203 as tb1_J200203"
        SQL += ",tb1.J200204 as tb1_J200204"
        SQL += ",tb1.J200205 as tb1_J200205"
        SQL += ",tb1.J200206 as tb1_J200206"
        SQL += ",tb1.J200207 as tb1_J200207"
        SQL += ",tb1.J200208 as tb1_J200208"
        SQL += ",tb1.J200209 as tb1_J200209"
        SQL += ",tb1.J200301 as tb1_J200301"
        SQL += ",tb1.J200302 as tb1_J200302"
        SQL += ",tb1.J200303 as tb1_J200303"
        SQL += ",tb1.J200304 as tb1_J200304"
        SQL += ",tb1.J200305 as tb1_J200305"
        SQL += ",tb1.J200306 as tb1_J200306"
        SQL += ",tb1.J200307 as tb1_J200307"
        SQL += ",tb1.J200308 as tb1_J200308"
        SQL += ",tb1.J200309 as tb1_J200309"
        SQL += ",tb1.J200401 as tb1_J200401"
        SQL += ",tb1.J200402 as tb1_J200402"
        SQL += ",tb1.J200403 as tb1_J200403"
        SQL += ",tb1.J200404 as tb1_J200404"
        SQL += ",tb1.J200405 as tb1_J200405"
        SQL += ",tb1.J200406 as tb1_J200406"
        SQL += ",tb1.J200407 as tb1_J200407"
        SQL += ",tb1.J200408 as tb1_J200408"
        SQL += ",tb1.J200409 as tb1_J200409"
        SQL += ",tb1.J204001 as tb1_J204001"
        SQL += ",tb1.J204002 as tb1_J204002"
        SQL += ",tb1.J204003 as tb1_J204003"
        SQL += ",tb1.J204004 as tb1_J204004"
        SQL += ",tb1.J204005 as tb1_J204005"
        SQL += ",tb1.J204006 as tb1_J204006"
        SQL += ",tb1.J204007 as tb1_J204007"
        SQL += ",tb1.J204008 as tb1_J204008"
        SQL += ",tb1.J204009 as tb1_J204009"
        SQL += ",tb1.J204101 as tb1_J204101"
        SQL += ",tb1.J204102 as tb1_J204102"
        SQL += ",tb1.J204103 as tb1_J204103"
        SQL += ",tb1.J204104 as tb1_J204104"
        SQL += ",tb1.J204105 as tb1_J204105"
        SQL += ",tb1.J204106 as tb1_J204106"
        SQL += ",tb1.J204107 as tb1_J204107"
        SQL += ",tb1.J204108 as tb1_J204108"
        SQL += ",tb1.J204109 as tb1_J204109"
        SQL += ",tb1.J204401 as tb1_J204401"
        SQL += ",tb1.J204402 as tb1_J204402"
        SQL += ",tb1.J204403 as tb1_J204403"
        SQL += ",tb1.J204404 as tb1_J204404"
        SQL += ",tb1.J204405 as tb1_J204405"
        SQL += ",tb1.J204406 as tb1_J204406"
        SQL += ",tb1.J204407 as tb1_J204407"
        SQL += ",tb1.J204408 as tb1_J204408"
        SQL += ",tb1.J204409 as tb1_J204409"
        SQL += ",tb1.J204501 as tb1_J204501"
        SQL += ",tb1.J204502 as tb1_J204502"
        SQL += ",tb1.J204503 as tb1_J204503"
        SQL += ",tb1.J204504 as tb1_J204504"
        SQL += ",tb1.J204505 as tb1_J204505"
        SQL += ",tb1.J204506 as tb1_J204506"
        SQL += ",tb1.J204507 as tb1_J204507"
        SQL += ",tb1.J204508 as tb1_J204508"
        SQL += ",tb1.J204509 as tb1_J204509"
        SQL += ",tb1.J234101 as tb1_J234101"
        SQL += ",tb1.J234102 as tb1_J234102"
        SQL += ",tb1.J234103 as tb1_J234103"
        SQL += ",tb1.J234104 as tb1_J234104"
        SQL += ",tb1.J234105 as tb1_J234105"
        SQL += ",tb1.J234106 as tb1_J234106"
        SQL += ",tb1.J234107 as tb1_J234107"
        SQL += ",tb1.J234108 as tb1_J234108"
        SQL += ",tb1.J234109 as tb1_J234109"
        SQL += ",tb1.J234501 as tb1_J234501"
        SQL += ",tb1.J234502 as tb1_J234502"
        SQL += ",tb1.J234503 as tb1_J234503"
        SQL += ",tb1.J234504 as tb1_J234504"
        SQL += ",tb1.J234505 as tb1_J234505"
        SQL += ",tb1.J234506 as tb1_J234506"
        SQL += ",tb1.J234507 as tb1_J234507"
        SQL += ",tb1.J234508 as tb1_J234508"
        SQL += ",tb1.J234509 as tb1_J234509"
        SQL += ",tb1.J264101 as tb1_J264101"
        SQL += ",tb1.J264102 as tb1_J264102"
        SQL += ",tb1.J264103 as tb1_J264103"
        SQL += ",tb1.J264104 as tb1_J264104"
        SQL += ",tb1.J264105 as tb1_J264105"
        SQL += ",tb1.J264106 as tb1_J264106"
        SQL += ",tb1.J264107 as tb1_J264107"
        SQL += ",tb1.J264108 as tb1_J264108"
        SQL += ",tb1.J264109 as tb1_J264109"
        SQL += ",tb1.J264501 as tb1_J264501"
        SQL += ",tb1.J264502 as tb1_J264502"
        SQL += ",tb1.J264503 as tb1_J264503"
        SQL += ",tb1.J264504 as tb1_J264504"
        SQL += ",tb1.J264505 as tb1_J264505"
        SQL += ",tb1.J264506 as tb1_J264506"
        SQL += ",tb1.J264507 as tb1_J264507"
        SQL += ",tb1.J264508 as tb1_J264508"
        SQL += ",tb1.J264509 as tb1_J264509"
        'tb2
        SQL += ",tb2.DIV as tb2_DIV"
        SQL += ",tb2.J0001 as tb2_J0001"
        SQL += ",tb2.J0002 as tb2_J0002"
        SQL += ",tb2.J0003 as tb2_J0003"
        SQL += ",tb2.J0004 as tb2_J0004"
        SQL += ",tb2.J0040 as tb2_J0040"
        SQL += ",tb2.J0041 as tb2_J0041"
        SQL += ",tb2.J0044 as tb2_J0044"
        SQL += ",tb2.J0341 as tb2_J0341"
        SQL += ",tb2.J0641 as tb2_J0641"

        SQL += " from JISY07011 as tb1"
        ' The join matches on fiscal year, prefecture and insurer, so a tb1 row gets one update
        ' for each of its work rows that passes the filter.
        SQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 switches the insurer filter. 0 keeps only InsurerNumber. 1 keeps every insurer in
        ' the prefecture whose 保険者マスタ SEL is 1. Any other value matches no rows. Only work rows
        ' with DIV 10 to 18 and base rows with DIV 04 qualify.
        SQL += " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) " &
        " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb2.DIV >= 10  and  tb2.DIV <= 18  and  tb1.DIV = 04"

        Try

            dR3 = _database.ExecuteSql2(SQL)
            ' With no rows the loop is skipped and the function still returns True having changed
            ' nothing.
            If dR3.HasRows Then
                While dR3.Read
                    Dim w更正医療担当者負担額 As Decimal = CDec(dR3("tb2_J0041"))         '更正医療担当者負担額
                    ' The unit price is rounded to 4 places once, so the stored price and the
                    ' three products below all use the same value.
                    Dim w点数単価 As Decimal = _common.Round(CDec(dR3("tb2_J0044")), 4, enmRoundType.ROUND_OFF)         '点数単価
                    Dim w更正医療件数 As Decimal = CDec(dR3("tb2_J0341"))                  '更正医療件数
                    Dim w更正医療日数 As Decimal = CDec(dR3("tb2_J0641"))                  '更正医療日数

                    ' The key columns are written back with the values just read from the same
                    ' row, so the WHERE on PKSEQ alone decides which row changes.
                    SQL = "UPDATE JISY07011 SET "
                    SQL += " NENDO =  '" & Replace(dR3("tb1_NENDO") & "", "'", "''") & "'"
                    SQL += ",TCD =  " & dR3("tb1_TCD")
                    SQL += ",HCD =  " & dR3("tb1_HCD")
                    SQL += ",DIV =  " & dR3("tb1_DIV")
                    SQL += ",CHKKEY =  '" & Replace(dR3("tb1_CHKKEY") & "", "'", "''") & "'"

                    Dim i As Integer
                    ' Maps work DIV 10 to 18 onto slots 1 to 9. For example, DIV 12 gives i = 3,
                    ' so "d2" yields "03" and the columns become J200103, J204103 and so on.
                    i = dR3("tb2_DIV") - 9

                    ' Text values have single quotes doubled before being placed in the quoted SQL
                    ' literal.
                    SQL += ",J2001" + i.ToString("d2") + "='" & Replace(dR3("tb2_J0001") & "", "'", "''") & "'"
                    SQL += ",J2002" + i.ToString("d2") + "='" & Replace(dR3("tb2_J0002") & "", "'", "''") & "'"
                    SQL += ",J2003" + i.ToString("d2") + "='" & Replace(dR3("tb2_J0003") & "", "'", "''") & "'"
                    SQL += ",J2004" + i.ToString("d2") + "='" & Replace(dR3("tb2_J0004") & "", "'", "''") & "'"
                    SQL += ",J2040" + i.ToString("d2") + "='" & Replace(dR3("tb2_J0040") & "", "'", "''") & "'"
                    ' Numeric values are concatenated unquoted, using their default string form.
                    SQL += ",J2041" + i.ToString("d2") + "=" & w更正医療担当者負担額
                    SQL += ",J2044" + i.ToString("d2") + "=" & w点数単価
                    ' Each amount is quantity times unit price, passed to _common.Round with 0
                    ' digits and ROUND_DOWN. For example, 1235 × 10.5 = 12967.5 goes in before
                    ' being stored. The same pattern is used for the count and day columns below.
                    SQL += ",J2045" + i.ToString("d2") + "=" & _common.Round(w更正医療担当者負担額 * w点数単価, 0, enmRoundType.ROUND_DOWN)
                    SQL += ",J2341" + i.ToString("d2") + "=" & w更正医療件数
                    SQL += ",J2345" + i.ToString("d2") + "=" & _common.Round(w更正医療件数 * w点数単価, 0, enmRoundType.ROUND_DOWN)
                    SQL += ",J2641" + i.ToString("d2") + "=" & w更正医療日数
                    SQL += ",J2645" + i.ToString("d2") + "=" & _common.Round(w更正医療日数 * w点数単価, 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ identifies the tb1 row read in this iteration.
                    SQL += " where PKSEQ = " & dR3("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as soon as it is built, while the reader is still open. A
                    ' failure part-way leaves earlier rows already updated.
                    _database.ExecuteSql(SQL)

                End While
            End If

            ' Reached only after the loop finishes, so True means every joined row was processed.
            J060111Z更23 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception for the caller.
            Throw New Exception("J060111Z更23 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The check guards against the
            ' case where ExecuteSql2 threw before assigning it.
            If dR3 IsNot Nothing Then
                dR3.Dispose()
            End If
        End Try

    End Function

End Class
