' Copies values from the work table JISY07WK into the matching DIV 03 rows of JISY07011, for one
' fiscal year and prefecture. The rows cover either one insurer or every insurer flagged SEL = 1
' in 保険者マスタ. A single join query reads both tables, and each result row produces its own UPDATE
' whose target column names end in the two-digit form of tb2.DIV. Amount columns are recomputed
' there from the J0041, J0341 and J0641 values times the rounded J0044 rate. The method depends on
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _common from the rest of the partial
' class.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '' 県番号
    '' 保険者番号

    Public Function J060111更23(ByVal gikbn1 As Integer) As Boolean

        ' The reader is declared outside the Try so that the Finally block can dispose it whether
        ' the loop finishes or throws.
        Dim tr As OdbcDataReader = Nothing
        ' Errors are rethrown, never swallowed, so a normal return always yields True, even when
        ' no row matched.
        Dim result As Boolean = False
        Dim strSQL As String = ""

        ' Every column gets a tb1_ or tb2_ alias so that names found in both tables, such as NENDO
        ' and DIV, can be read separately in the loop.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J200101 as tb1_J200101"
        strSQL += ",tb1.J200102 as tb1_J200102"
        strSQL += ",tb1.J200103 as tb1_J200103"
        strSQL += ",tb1.J200104 as tb1_J200104"
        strSQL += ",tb1.J200105 as tb1_J200105"
        strSQL += ",tb1.J200106 as tb1_J200106"
        strSQL += ",tb1.J200107 as tb1_J200107"
        strSQL += ",tb1.J200108 as tb1_J200108"
        strSQL += ",tb1.J200109 as tb1_J200109"
        strSQL += ",tb1.J200201 as tb1_J200201"
        strSQL += ",tb1.J200202 as tb1_J200202"
        strSQL += ",tb1.J200203 as tb1_J200203"
        strSQL += ",tb1.J200204 as tb1_J200204"
        strSQL += ",tb1.J200205 as tb1_J200205"
        strSQL += ",tb1.J200206 as tb1_J200206"
        strSQL += ",tb1.J200207 as tb1_J200207"
        strSQL += ",tb1.J200208 as tb1_J200208"
        strSQL += ",tb1.J200209 as tb1_J200209"
        strSQL += ",tb1.J200301 as tb1_J200301"
        strSQL += ",tb1.J200302 as tb1_J200302"
        strSQL += ",tb1.J200303 as tb1_J200303"
        strSQL += ",tb1.J200304 as tb1_J200304"
        strSQL += ",tb1.J200305 as tb1_J200305"
        strSQL += ",tb1.J200306 as tb1_J200306"
        strSQL += ",tb1.J200307 as tb1_J200307"
        strSQL += ",tb1.J200308 as tb1_J200308"
        strSQL += ",tb1.J200309 as tb1_J200309"
        strSQL += ",tb1.J200401 as tb1_J200401"
        strSQL += ",tb1.J200402 as tb1_J200402"
        strSQL += ",tb1.J200403 as tb1_J200403"
        strSQL += ",tb1.J200404 as tb1_J200404"
        strSQL += ",tb1.J200405 as tb1_J200405"
        strSQL += ",tb1.J200406 as tb1_J200406"
        strSQL += ",tb1.J200407 as tb1_J200407"
        strSQL += ",tb1.J200408 as tb1_J200408"
        strSQL += ",tb1.J200409 as tb1_J200409"
        strSQL += ",tb1.J204001 as tb1_J204001"
        strSQL += ",tb1.J204002 as tb1_J204002"
        strSQL += ",tb1.J204003 as tb1_J204003"
        strSQL += ",tb1.J204004 as tb1_J204004"
        strSQL += ",tb1.J204005 as tb1_J204005"
        strSQL += ",tb1.J204006 as tb1_J204006"
        strSQL += ",tb1.J204007 as tb1_J204007"
        strSQL += ",tb1.J204008 as tb1_J204008"
        strSQL += ",tb1.J204009 as tb1_J204009"
        strSQL += ",tb1.J204101 as tb1_J204101"
        strSQL += ",tb1.J204102 as tb1_J204102"
        strSQL += ",tb1.J204103 as tb1_J204103"
        strSQL += ",tb1.J204104 as tb1_J204104"
        strSQL += ",tb1.J204105 as tb1_J204105"
        strSQL += ",tb1.J204106 as tb1_J204106"
        strSQL += ",tb1.J204107 as tb1_J204107"
        strSQL += ",tb1.J204108 as tb1_J204108"
        strSQL += ",tb1.J204109 as tb1_J204109"
        strSQL += ",tb1.J204401 as tb1_J204401"
        strSQL += ",tb1.J204402 as tb1_J204402"
        strSQL += ",tb1.J204403 as tb1_J204403"
        strSQL += ",tb1.J204404 as tb1_J204404"
        strSQL += ",tb1.J204405 as tb1_J204405"
        strSQL += ",tb1.J204406 as tb1_J204406"
        strSQL += ",tb1.J204407 as tb1_J204407"
        strSQL += ",tb1.J204408 as tb1_J204408"
        strSQL += ",tb1.J204409 as tb1_J204409"
        strSQL += ",tb1.J204501 as tb1_J204501"
        strSQL += ",tb1.J204502 as tb1_J204502"
        strSQL += ",tb1.J204503 as tb1_J204503"
        strSQL += ",tb1.J204504 as tb1_J204504"
        strSQL += ",tb1.J204505 as tb1_J204505"
        strSQL += ",tb1.J204506 as tb1_J204506"
        strSQL += ",tb1.J204507 as tb1_J204507"
        strSQL += ",tb1.J204508 as tb1_J204508"
        strSQL += ",tb1.J204509 as tb1_J204509"
        strSQL += ",tb1.J234101 as tb1_J234101"
        strSQL += ",tb1.J234102 as tb1_J234102"
        strSQL += ",tb1.J234103 as tb1_J234103"
        strSQL += ",tb1.J234104 as tb1_J234104"
        strSQL += ",tb1.J234105 as tb1_J234105"
        strSQL += ",tb1.J234106 as tb1_J234106"
        strSQL += ",tb1.J234107 as tb1_J234107"
        strSQL += ",tb1.J234108 as tb1_J234108"
        strSQL += ",tb1.J234109 as tb1_J234109"
        strSQL += ",tb1.J234501 as tb1_J234501"
        strSQL += ",tb1.J234502 as tb1_J234502"
        strSQL += ",tb1.J234503 as tb1_J234503"
        strSQL += ",tb1.J234504 as tb1_J234504"
        strSQL += ",tb1.J234505 as tb1_J234505"
        strSQL += ",tb1.J234506 as tb1_J234506"
        strSQL += ",tb1.J234507 as tb1_J234507"
        strSQL += ",tb1.J234508 as tb1_J234508"
        strSQL += ",tb1.J234509 as tb1_J234509"
        strSQL += ",tb1.J264101 as tb1_J264101"
        strSQL += ",tb1.J264102 as tb1_J264102"
        strSQL += ",tb1.J264103 as tb1_J264103"
        strSQL += ",tb1.J264104 as tb1_J264104"
        strSQL += ",tb1.J264105 as tb1_J264105"
        strSQL += ",tb1.J264106 as tb1_J264106"
        strSQL += ",tb1.J264107 as tb1_J264107"
        strSQL += ",tb1.J264108 as tb1_J264108"
        strSQL += ",tb1.J264109 as tb1_J264109"
        strSQL += ",tb1.J264501 as tb1_J264501"
        strSQL += ",tb1.J264502 as tb1_J264502"
        strSQL += ",tb1.J264503 as tb1_J264503"
        strSQL += ",tb1.J264504 as tb1_J264504"
        strSQL += ",tb1.J264505 as tb1_J264505"
        strSQL += ",tb1.J264506 as tb1_J264506"
        strSQL += ",tb1.J264507 as tb1_J264507"
        strSQL += ",tb1.J264508 as tb1_J264508"
        strSQL += ",tb1.J264509 as tb1_J264509"
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"
        strSQL += ",tb2.J0341 as tb2_J0341"
        strSQL += ",tb2.J0641 as tb2_J0641"

        strSQL += " from JISY07011 as tb1"

        ' This is an inner join on year, prefecture and insurer. A tb1 row that matches several
        ' tb2 rows with different DIV values comes back once per match, and each copy updates a
        ' different column group of that same row.
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO" &
                    " and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' gikbn1 is embedded as a literal to pick the branch. With 0, the first branch reads "0 =
        ' 0" and limits the rows to HCD = InsurerNumber. With 1, the second branch reads "1= 1"
        ' and takes every insurer of the prefecture whose SEL is 1. Any other value matches no
        ' rows. tb2.DIV <= 9 keeps the column suffix to two digits.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " &
                  " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                  " and  " &
                  "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( " &
                      "(select SEL from 保険者マスタ where  TCD = tb1.TCD " &
                      " and  HCD = tb1.HCD) " &
                      " = 1 " &
                      " and   " & gikbn1.ToString & "= 1)" &
                  ")" &
                  " and " &
                  " tb1.NENDO = tb2.NENDO " &
                  " and " &
                  " tb1.TCD = tb2.TCD " &
                  " and " &
                  " tb1.HCD = tb2.HCD " &
                  " and " &
                  " tb2.DIV <= 9  " &
                  " and " &
                  " tb1.DIV = 03"

        Try

            ' The reader stays open for the whole loop, and each UPDATE below runs through
            ' _database.ExecuteSql while it is still open.
            tr = _database.ExecuteSql2(strSQL)

            ' With no rows, the loop is skipped and nothing is written, but the method still
            ' succeeds.
            If tr.HasRows Then
                While tr.Read
                    ' Each reader value is converted implicitly to Decimal. A DBNull here fails
                    ' the conversion and reaches the Catch.
                    Dim 保1 As Decimal = tr("tb2_J0041")
                    ' The rate is rounded to 4 decimal places once, before use. The stored J2044
                    ' column and all three products use this same rounded value.
                    Dim 保2 As Decimal = _common.Round(tr("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    Dim 食 As Decimal = tr("tb2_J0341")
                    Dim 全 As Decimal = tr("tb2_J0641")
                    ' The key and control columns are rewritten with their current values. Each
                    ' string is wrapped in single quotes with any embedded quote doubled.
                    ' Appending "" turns a DBNull into an empty string before Replace is called.
                    strSQL = "UPDATE JISY07011 SET "
                    strSQL += " NENDO =  '" & (tr("tb1_NENDO") & "").Replace("'", "''") & "'"
                    strSQL += ",TCD =  " & tr("tb1_TCD")
                    strSQL += ",HCD =  " & tr("tb1_HCD")
                    strSQL += ",DIV =  " & tr("tb1_DIV")
                    strSQL += ",CHKKEY =  '" & (tr("tb1_CHKKEY") & "").Replace("'", "''") & "'"
                    ' intDiv2 picks the target column group. The "d2" format turns 3 into "03", so
                    ' "J2001" becomes J200103.
                    Dim intDiv2 As Integer = tr("tb2_DIV")

                    strSQL += ",J2001" & intDiv2.ToString("d2") & "='" & (tr("tb2_J0001") & "").Replace("'", "''") & "'"
                    strSQL += ",J2002" & intDiv2.ToString("d2") & "='" & (tr("tb2_J0002") & "").Replace("'", "''") & "'"
                    strSQL += ",J2003" & intDiv2.ToString("d2") & "='" & (tr("tb2_J0003") & "").Replace("'", "''") & "'"
                    strSQL += ",J2004" & intDiv2.ToString("d2") & "='" & (tr("tb2_J0004") & "").Replace("'", "''") & "'"
                    strSQL += ",J2040" & intDiv2.ToString("d2") & "='" & (tr("tb2_J0040") & "").Replace("'", "''") & "'"

                    ' The numeric values are appended unquoted, in their default string form.
                    strSQL += ",J2041" & intDiv2.ToString("d2") & "=" & 保1
                    strSQL += ",J2044" & intDiv2.ToString("d2") & "=" & 保2
                    ' Each amount is the base times the rate, rounded with ROUND_DOWN to 0 places.
                    ' For example, 保1 = 1000 and 保2 = 0.1235 give 123.5, which this rounding makes
                    ' 123. J2345 and J2645 below follow the same pattern with 食 and 全.
                    strSQL += ",J2045" & intDiv2.ToString("d2") & "=" & _common.Round((保1 * 保2), 0, enmRoundType.ROUND_DOWN)
                    strSQL += ",J2341" & intDiv2.ToString("d2") & "=" & 食
                    strSQL += ",J2345" & intDiv2.ToString("d2") & "=" & _common.Round((食 * 保2), 0, enmRoundType.ROUND_DOWN)
                    strSQL += ",J2641" & intDiv2.ToString("d2") & "=" & 全
                    strSQL += ",J2645" & intDiv2.ToString("d2") & "=" & _common.Round((全 * 保2), 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ limits each UPDATE to the single tb1 row that the current result row
                    ' came from.
                    strSQL = strSQL & " where PKSEQ = " & tr("tb1_PKSEQ") & ";"

                    ' Updates run one at a time as the reader advances. If one fails, the loop
                    ' stops, and rows updated before it are not undone by this method.
                    _database.ExecuteSql(strSQL)

                End While
            End If

            result = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so the caller can tell which step failed.
            Throw New Exception("J060111更23 " & ex.Message, ex)
        Finally
            ' Disposing the reader here releases it on both the success path and the failure path.
            If tr IsNot Nothing Then
                tr.Dispose()
            End If
        End Try

        Return result
    End Function
End Class
