' Recomputes a set of monthly report columns in GETUC03_AK for one month, prefecture and insurer.
' The select at the top finds the matching rows. For each row, an UPDATE is built whose values
' come from Refer2 lookups over the 保険給付, 食事差額, 秋田療養費 and 秋田移送費 sources, filtered to DIV = 3, and
' five further columns are reset to zero. Option Strict Off lets the untyped reader values be
' concatenated straight into the SQL text.
Option Strict Off

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Returns True when every matched row has been updated; any failure is rethrown, so False is
    ''' never returned to a caller.
    ''' </summary>
    Public Function 月報転記3_前() As Boolean
        ' Declared outside the Try so that Finally can dispose the reader whether the query fails,
        ' the loop throws or all rows succeed.
        Dim rs3 As Odbc.OdbcDataReader = Nothing
        ' Stays False until the whole loop finishes, and only becomes the return value if no
        ' exception escapes.
        Dim rc As Boolean = False
        Dim strSQL As String
        ' The column list is built one field per line with a tb1_ alias; only tb1_TUKI, tb1_TCD
        ' and tb1_HCD are read back later, so the G0C columns selected here are not used by this
        ' method.
        strSQL = "select "
        strSQL += " " & "tb1.NENDO as tb1_NENDO"
        strSQL += "," & "tb1.TUKI as tb1_TUKI"
        strSQL += "," & "tb1.TCD as tb1_TCD"
        strSQL += "," & "tb1.HCD as tb1_HCD"
        strSQL += "," & "tb1.DIV as tb1_DIV"
        strSQL += "," & "tb1.CHKKEY as tb1_CHKKEY"
        strSQL += "," & "tb1.G0C241 as tb1_G0C241"
        strSQL += "," & "tb1.G0C242 as tb1_G0C242"
        strSQL += "," & "tb1.G0C243 as tb1_G0C243"
        strSQL += "," & "tb1.G0C244 as tb1_G0C244"
        strSQL += "," & "tb1.G0C246 as tb1_G0C246"
        strSQL += "," & "tb1.G0C247 as tb1_G0C247"
        strSQL += "," & "tb1.G0C248 as tb1_G0C248"
        strSQL += "," & "tb1.G0C249 as tb1_G0C249"
        strSQL += "," & "tb1.G0C250 as tb1_G0C250"
        strSQL += "," & "tb1.G0C252 as tb1_G0C252"
        strSQL += "," & "tb1.G0C253 as tb1_G0C253"
        strSQL += "," & "tb1.G0C254 as tb1_G0C254"
        strSQL += "," & "tb1.G0C255 as tb1_G0C255"
        strSQL += "," & "tb1.G0C257 as tb1_G0C257"
        strSQL += "," & "tb1.G0C270 as tb1_G0C270"
        strSQL += "," & "tb1.G0C271 as tb1_G0C271"
        strSQL += "," & "tb1.G0C272 as tb1_G0C272"
        strSQL += "," & "tb1.G0C273 as tb1_G0C273"
        strSQL += "," & "tb1.G0C275 as tb1_G0C275"
        strSQL += "," & "tb1.G0C282 as tb1_G0C282"
        strSQL += "," & "tb1.G0C283 as tb1_G0C283"
        strSQL += "," & "tb1.G0C284 as tb1_G0C284"
        strSQL += "," & "tb1.G0C285 as tb1_G0C285"
        strSQL += "," & "tb1.G0C287 as tb1_G0C287"
        strSQL += "," & "tb1.G0C462 as tb1_G0C462"
        strSQL += "," & "tb1.G0C463 as tb1_G0C463"
        strSQL += "," & "tb1.G0C464 as tb1_G0C464"
        strSQL += "," & "tb1.G0C465 as tb1_G0C465"
        strSQL += "," & "tb1.G0C466 as tb1_G0C466"
        strSQL += "," & "tb1.G0C467 as tb1_G0C467"
        strSQL += "," & "tb1.G0C468 as tb1_G0C468"
        strSQL += "," & "tb1.G0C469 as tb1_G0C469"
        strSQL += "," & "tb1.G0C470 as tb1_G0C470"
        strSQL += "," & "tb1.G0C474 as tb1_G0C474"
        strSQL += "," & "tb1.G0C475 as tb1_G0C475"
        strSQL += "," & "tb1.G0C476 as tb1_G0C476"
        strSQL += "," & "tb1.G0C477 as tb1_G0C477"
        strSQL += "," & "tb1.G0C478 as tb1_G0C478"
        strSQL += "," & "tb1.G0C479 as tb1_G0C479"
        strSQL += "," & "tb1.G0C480 as tb1_G0C480"
        strSQL += "," & "tb1.G0C481 as tb1_G0C481"
        strSQL += "," & "tb1.G0C482 as tb1_G0C482"
        strSQL += "," & "tb1.G0C276 as tb1_G0C276"
        strSQL += "," & "tb1.G0C277 as tb1_G0C277"
        strSQL += "," & "tb1.G0C278 as tb1_G0C278"
        strSQL += "," & "tb1.G0C279 as tb1_G0C279"
        strSQL += "," & "tb1.G0C281 as tb1_G0C281"

        strSQL += " from GETUC03_AK as tb1"

        ' YearMonth is placed inside quotes as text, while PrefectureCode and InsurerNumber go in
        ' unquoted as numbers, matching how the per-row conditions below treat TUKI, TCD and HCD.
        strSQL += " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' Keeps this reader open while each row's UPDATE is executed through
            ' _database.ExecuteSql.
            rs3 = _database.ExecuteSql2(strSQL)

            ' With no matching rows nothing is updated, and the method still returns True.
            If rs3.HasRows = True Then

                ' One UPDATE runs per fetched row. If several rows share the same TUKI, TCD and
                ' HCD (for example, different DIV values), the same statement is rebuilt and run
                ' once for each of them.
                While rs3.Read = True

                    ' Each SET value is the text Refer2 returns, placed into the SQL without
                    ' quotes, so that text must already be a valid SQL value for the target
                    ' column.
                    Dim str3 As String = "UPDATE GETUC03_AK SET "
                    ' Every lookup uses the same condition built from the current row. For a row
                    ' with TUKI X, TCD 5 and HCD 123 it reads "TUKI = 'X' And TCD = 5 And HCD =
                    ' 123 And DIV = 3"; only the source name and column change from line to line.
                    str3 += " G0C241 =  " & Refer2("保険給付", "T281", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C242 =  " & Refer2("保険給付", "T283", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C243 =  " & Refer2("保険給付", "T284", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C244 =  " & Refer2("保険給付", "T285", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C246 =  " & Refer2("保険給付", "T286", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    ' G0C247 and G0C248 read T261 and T263, the same sources as G0C477 and G0C479
                    ' further down, so each pair gets the same looked-up value.
                    str3 += ",G0C247 =  " & Refer2("保険給付", "T261", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C248 =  " & Refer2("保険給付", "T263", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C249 =  " & Refer2("保険給付", "T264", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C250 =  " & Refer2("保険給付", "T265", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C252 =  " & Refer2("保険給付", "T266", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    ' These four columns take their values from the 食事差額 source instead of 保険給付,
                    ' with the same DIV = 3 condition.
                    str3 += ",G0C253 =  " & Refer2("食事差額", "T111", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C254 =  " & Refer2("食事差額", "T114", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C255 =  " & Refer2("食事差額", "T115", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C257 =  " & Refer2("食事差額", "T116", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    ' G0C270 to G0C275 are filled from columns RK271 to RK275 of 秋田療養費.
                    str3 += ",G0C270 =  " & Refer2("秋田療養費", "RK271", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C271 =  " & Refer2("秋田療養費", "RK272", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C272 =  " & Refer2("秋田療養費", "RK273", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C273 =  " & Refer2("秋田療養費", "RK274", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C275 =  " & Refer2("秋田療養費", "RK275", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    ' G0C282 to G0C287 are filled from columns IK31 to IK35 of 秋田移送費.
                    str3 += ",G0C282 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C283 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C284 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C285 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C287 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    ' G0C462 to G0C476 map in order onto T11 to T13, T21 to T23, T31 to T33 and
                    ' T41 to T43 of 保険給付.
                    str3 += ",G0C462 =  " & Refer2("保険給付", "T11", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C463 =  " & Refer2("保険給付", "T12", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C464 =  " & Refer2("保険給付", "T13", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C465 =  " & Refer2("保険給付", "T21", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C466 =  " & Refer2("保険給付", "T22", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C467 =  " & Refer2("保険給付", "T23", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C468 =  " & Refer2("保険給付", "T31", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C469 =  " & Refer2("保険給付", "T32", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C470 =  " & Refer2("保険給付", "T33", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C474 =  " & Refer2("保険給付", "T41", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C475 =  " & Refer2("保険給付", "T42", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C476 =  " & Refer2("保険給付", "T43", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    ' G0C477 to G0C482 map onto T261 to T263 and T271 to T273 of 保険給付.
                    str3 += ",G0C477 =  " & Refer2("保険給付", "T261", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C478 =  " & Refer2("保険給付", "T262", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C479 =  " & Refer2("保険給付", "T263", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C480 =  " & Refer2("保険給付", "T271", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C481 =  " & Refer2("保険給付", "T272", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")
                    str3 += ",G0C482 =  " & Refer2("保険給付", "T273", "TUKI = '" & rs3("tb1_TUKI") & "' And TCD = " & rs3("tb1_TCD") & " And HCD = " & rs3("tb1_HCD") & " And DIV = 3", "")

                    ' These five columns are not looked up but reset to zero on every matched row,
                    ' so any value they held before the run is lost.
                    str3 += ",G0C276 = 0"
                    str3 += ",G0C277 = 0"
                    str3 += ",G0C278 = 0"
                    str3 += ",G0C279 = 0"
                    str3 += ",G0C281 = 0"

                    ' The WHERE uses TUKI, TCD and HCD but not DIV, so the statement changes every
                    ' row that shares those three values, whatever its DIV.
                    str3 += " where TUKI = '" & rs3("tb1_TUKI") & "' and TCD = " & rs3("tb1_TCD") & " and HCD = " & rs3("tb1_HCD") & ";"

                    ' Each statement runs on its own, so if a later row fails, the rows already
                    ' updated keep their new values.
                    _database.ExecuteSql(str3)

                End While

            End If

            ' This point is reached only after every row has been processed without an exception.
            rc = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so callers can see which transfer step failed.
            Throw New Exception("月報転記3_前 " & ex.Message, ex)
        Finally
            ' The reader is Nothing if ExecuteSql2 threw before it returned, so this check avoids
            ' calling Dispose on Nothing.
            If rs3 IsNot Nothing Then
                rs3.Dispose()
            End If
        End Try

        ' This is reached only on success, because the Catch block always throws; by then rc is
        ' always True.
        Return rc

    End Function



End Class
