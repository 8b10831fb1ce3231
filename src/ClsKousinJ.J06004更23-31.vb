' Copies figures from the JISY08F31D source table into the yearly table JISY07001, using the
' JISY07WK work table as a staging step. J06004更31 empties JISY07WK and refills it with one row
' per qualifying source row. J06004更23 joins those work rows back to the DIV 03 rows of JISY07001
' and writes each work row into a set of columns chosen by that work row's DIV. J06004更23 reads
' only what is in JISY07WK, so it picks up whatever the last J06004更31 run left there. Both
' methods filter on the shared FiscalYear, PrefectureNumber and InsurerNumber values and send SQL
' through _database.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "J06004更23"
    ''' <summary>
    ''' Returns True whenever it returns normally. Any failure is rethrown with the method name
    ''' prefixed, so False never reaches the caller.
    ''' </summary>
    Public Function J06004更23(gikbn1 As Integer) As Boolean
        Dim sql As String
        Dim dr As OdbcDataReader = Nothing

        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J200101 as tb1_J200101"
        sql += ",tb1.J200102 as tb1_J200102"
        sql += ",tb1.J200103 as tb1_J200103"
        sql += ",tb1.J200104 as tb1_J200104"
        sql += ",tb1.J200105 as tb1_J200105"
        sql += ",tb1.J200106 as tb1_J200106"
        sql += ",tb1.J200107 as tb1_J200107"
        sql += ",tb1.J200108 as tb1_J200108"
        sql += ",tb1.J200109 as tb1_J200109"
        sql += ",tb1.J200201 as tb1_J200201"
        sql += ",tb1.J200202 as tb1_J200202"
        sql += ",tb1.J200203 as tb1_J200203"
        sql += ",tb1.J200204 as tb1_J200204"
        sql += ",tb1.J200205 as tb1_J200205"
        sql += ",tb1.J200206 as tb1_J200206"
        sql += ",tb1.J200207 as tb1_J200207"
        sql += ",tb1.J200208 as tb1_J200208"
        sql += ",tb1.J200209 as tb1_J200209"
        sql += ",tb1.J200301 as tb1_J200301"
        sql += ",tb1.J200302 as tb1_J200302"
        sql += ",tb1.J200303 as tb1_J200303"
        sql += ",tb1.J200304 as tb1_J200304"
        sql += ",tb1.J200305 as tb1_J200305"
        sql += ",tb1.J200306 as tb1_J200306"
        sql += ",tb1.J200307 as tb1_J200307"
        sql += ",tb1.J200308 as tb1_J200308"
        sql += ",tb1.J200309 as tb1_J200309"
        sql += ",tb1.J200401 as tb1_J200401"
        sql += ",tb1.J200402 as tb1_J200402"
        sql += ",tb1.J200403 as tb1_J200403"
        sql += ",tb1.J200404 as tb1_J200404"
        sql += ",tb1.J200405 as tb1_J200405"
        sql += ",tb1.J200406 as tb1_J200406"
        sql += ",tb1.J200407 as tb1_J200407"
        sql += ",tb1.J200408 as tb1_J200408"
        sql += ",tb1.J200409 as tb1_J200409"
        sql += ",tb1.J204001 as tb1_J204001"
        sql += ",tb1.J204002 as tb1_J204002"
        sql += ",tb1.J204003 as tb1_J204003"
        sql += ",tb1.J204004 as tb1_J204004"
        sql += ",tb1.J204005 as tb1_J204005"
        sql += ",tb1.J204006 as tb1_J204006"
        sql += ",tb1.J204007 as tb1_J204007"
        sql += ",tb1.J204008 as tb1_J204008"
        sql += ",tb1.J204009 as tb1_J204009"
        sql += ",tb1.J204101 as tb1_J204101"
        sql += ",tb1.J204102 as tb1_J204102"
        sql += ",tb1.J204103 as tb1_J204103"
        sql += ",tb1.J204104 as tb1_J204104"
        sql += ",tb1.J204105 as tb1_J204105"
        sql += ",tb1.J204106 as tb1_J204106"
        sql += ",tb1.J204107 as tb1_J204107"
        sql += ",tb1.J204108 as tb1_J204108"
        sql += ",tb1.J204109 as tb1_J204109"
        sql += ",tb1.J204401 as tb1_J204401"
        sql += ",tb1.J204402 as tb1_J204402"
        sql += ",tb1.J204403 as tb1_J204403"
        sql += ",tb1.J204404 as tb1_J204404"
        sql += ",tb1.J204405 as tb1_J204405"
        sql += ",tb1.J204406 as tb1_J204406"
        sql += ",tb1.J204407 as tb1_J204407"
        sql += ",tb1.J204408 as tb1_J204408"
        sql += ",tb1.J204409 as tb1_J204409"
        sql += ",tb1.J204501 as tb1_J204501"
        sql += ",tb1.J204502 as tb1_J204502"
        sql += ",tb1.J204503 as tb1_J204503"
        sql += ",tb1.J204504 as tb1_J204504"
        sql += ",tb1.J204505 as tb1_J204505"
        sql += ",tb1.J204506 as tb1_J204506"
        sql += ",tb1.J204507 as tb1_J204507"
        sql += ",tb1.J204508 as tb1_J204508"
        sql += ",tb1.J204509 as tb1_J204509"
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.J0001 as tb2_J0001"
        sql += ",tb2.J0002 as tb2_J0002"
        sql += ",tb2.J0003 as tb2_J0003"
        sql += ",tb2.J0004 as tb2_J0004"
        sql += ",tb2.J0040 as tb2_J0040"
        sql += ",tb2.J0041 as tb2_J0041"
        sql += ",tb2.J0044 as tb2_J0044"
        sql += " from JISY07001 as tb1"
        sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 picks the insurer scope. With 0, only rows whose HCD equals InsurerNumber match.
        ' With 1, only rows whose insurer has SEL = 1 in 保険者マスタ match. Any other value matches no
        ' rows, and nothing is updated. tb2.DIV <= 9 keeps the column suffix within the 01–09
        ' range that this select reads back.
        sql += " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO " & " and  tb1.TCD = tb2.TCD " & " and  tb1.HCD = tb2.HCD " & " and  tb1.DIV = 03 " & " and  tb2.DIV <= 9"

        Try

            dr = _database.ExecuteSql2(sql)

            ' An empty result still counts as success and returns True.
            If dr.HasRows Then
                Dim strSql As String
                Dim i_div As Integer
                While dr.Read
                    ' The work row's DIV picks which column group is written. For example, DIV 3
                    ' formats as "03" and targets J200103, J200203 and so on. A DIV of 12 would
                    ' format as "12".
                    i_div = dr("tb2_DIV")

                    strSql = "UPDATE JISY07001 SET "
                    strSql += " J2001" & i_div.ToString("d2") & "=" & SqlQuote(dr("tb2_J0001"))
                    strSql += ",J2002" & i_div.ToString("d2") & "=" & SqlQuote(dr("tb2_J0002"))
                    strSql += ",J2003" & i_div.ToString("d2") & "=" & SqlQuote(dr("tb2_J0003"))
                    strSql += ",J2004" & i_div.ToString("d2") & "=" & SqlQuote(dr("tb2_J0004"))
                    strSql += ",J2040" & i_div.ToString("d2") & "=" & SqlQuote(dr("tb2_J0040"))
                    ' J0041 and J0044 are added without quotes, so they go into the statement as
                    ' numeric literals.
                    strSql += ",J2041" & i_div.ToString("d2") & "=" & dr("tb2_J0041")
                    strSql += ",J2044" & i_div.ToString("d2") & "=" & dr("tb2_J0044")
                    ' J2045 is J0041 times J0044, rounded with ROUND_DOWN to 0 places and written
                    ' as a whole number with no separators. For example, 7 × 2.5 = 17.5 gives 17.
                    strSql += ",J2045" & i_div.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dr("tb2_J0041") * dr("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' Each work row becomes its own UPDATE of the one JISY07001 row it joined to,
                    ' identified by PKSEQ. If several work rows share a year, prefecture and
                    ' insurer, they all target the same row but fill different DIV-suffixed
                    ' columns.
                    strSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSql)
                End While
            End If
            J06004更23 = True

        Catch ex As Exception
            Throw New Exception("J06004更23 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
#End Region


#Region "J06004更31"
    ''' <summary>
    ''' Like J06004更23, this returns True whenever it returns normally, and failures surface as
    ''' wrapped exceptions.
    ''' </summary>
    Public Function J06004更31(gikbn1 As Integer) As Boolean
        Dim sql As String
        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean = False

        ' The work table is cleared before the Try block, so each run replaces its contents
        ' completely. If this delete fails, the exception is not wrapped with the method name.
        _database.ExecuteSql("Delete From JISY07WK")

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0014 as tb1_J0014"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += " from JISY08F31D as tb1"

        ' The insurer scope follows the same gikbn1 rule as J06004更23. The filter also requires a
        ' non-empty J0010, HCD between 1 and 299, and DIV between 1 and 18. A row passes if its
        ' own J0011 is nonzero or the row with DIV + 18 has a nonzero J0011. If that paired row is
        ' missing, the subquery yields null, so only the row's own J0011 counts.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " & " and  tb1.J0010<>'' " & " and  tb1.HCD between 001 and 299 " & " and  tb1.DIV between 01 and 18 " & " and  (tb1.J0011<>0  or  (" & " (select J0011 from JISY08F31D where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0))" & " "

        Try

            dr = _database.ExecuteSql2(sql)

            If dr.HasRows Then
                Dim strSql As String

                While dr.Read
                    strSql = "insert into JISY07WK("
                    strSql += "  NENDO"
                    strSql += " ,TUKI"
                    strSql += " ,TCD"
                    strSql += " ,HCD"
                    strSql += " ,DIV"
                    strSql += " ,CHKKEY"
                    strSql += " ,J0001"
                    strSql += " ,J0002"
                    strSql += " ,J0003"
                    strSql += " ,J0004"
                    strSql += " ,J0040"
                    strSql += " ,J0041"
                    strSql += " ,J0042"
                    strSql += " ,J0044"
                    strSql += " ,J0045"
                    strSql += ")"
                    strSql += " values("
                    strSql += " " & SqlQuote(dr("tb1_NENDO"))
                    ' IIf evaluates both branches, so SqlQuote runs even when TUKI is DBNull. That
                    ' works because SqlQuote accepts DBNull, and an absent month is stored as SQL
                    ' null.
                    strSql += "," + IIf(IsDBNull(dr("tb1_TUKI")), "null", SqlQuote(dr("tb1_TUKI")))
                    strSql += "," & dr("tb1_TCD").ToString
                    strSql += "," & dr("tb1_HCD").ToString
                    strSql += "," & dr("tb1_DIV").ToString
                    strSql += "," & SqlQuote(dr("tb1_CHKKEY"))
                    strSql += "," & SqlQuote(dr("tb1_J0001"))
                    strSql += "," & SqlQuote(dr("tb1_J0002"))
                    strSql += "," & SqlQuote(dr("tb1_J0003"))
                    strSql += "," & SqlQuote(dr("tb1_J0004"))
                    strSql += "," & SqlQuote(dr("tb1_J0010"))
                    ' J0041 becomes this row's J0011 − J0014 plus the same difference read by
                    ' Refer2 from the paired row at DIV + 18. Because + binds tighter than &, the
                    ' condition ends with the sum. For example, DIV 5 looks up DIV 23, and 100 −
                    ' 20 plus a paired 30 − 10 gives 100.
                    strSql += "," & (dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F31D", "J0011-J0014", "NENDO = " & SqlQuote(dr("tb1_NENDO")) & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "")).ToString
                    ' J0042 and J0045 always start at zero in the work table.
                    strSql += ",0" 'AS tb1_J0042
                    ' J0017 is copied into J0044, which J06004更23 later multiplies by J0041 to get
                    ' J2045.
                    strSql += "," & dr("tb1_J0017").ToString
                    strSql += ",0" 'AS tb1_J0045
                    strSql += ");"

                    _database.ExecuteSql(strSql)
                End While
            End If
            flg = True
        Catch ex As Exception
            Throw New Exception("J06004更31 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return flg
    End Function
#End Region

    ''' <summary>
    ''' Builds a single-quoted SQL literal and doubles any embedded quote, so a'b becomes 'a''b'.
    ''' Nothing and DBNull both become an empty literal, '', not SQL null.
    ''' </summary>
    Private Shared Function SqlQuote(value As Object) As String
        Dim text As String = If(value Is Nothing OrElse IsDBNull(value), "", CStr(value))
        Return "'" & text.Replace("'", "''") & "'"
    End Function

End Class
