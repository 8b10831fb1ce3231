' Copies figures for one fiscal year and prefecture between tables, building each SQL statement as
' text and sending it through _database. H0702Z更21 reads qualifying HENY102F21 rows and inserts
' one derived row per source row into the work table HENY08WK. H0702Z更22 joins HENY08021A with
' HENY08WK rows whose DIV is 10 to 18 and writes the work values into numbered column groups of
' HENY08021A. Both filter on FiscalYear and PrefectureNumber, and on gikbn1: 0 restricts to
' InsurerNumber, 1 takes every insurer whose 保険者マスタ SEL is 1. Each streams a data reader, runs one
' statement per row read, disposes the reader in Finally, and either returns True or rethrows the
' error prefixed with its own name.
Partial Public Class ClsKousinH

#Region "更新医療"
    ''' <summary>
    ''' Reads HENY102F21 with one query, then issues one INSERT into HENY08WK per row read; when no
    ''' row matches nothing is inserted and the result is still True.
    ''' </summary>
    Public Function H0702Z更21(gikbn1 As Integer) As Boolean
        Dim drView As Odbc.OdbcDataReader = Nothing
        Dim blnRet As Boolean = False
        Dim sql As String = ""
        ' Each column is aliased with a tb1_ prefix so the loop below can read it by that name.
        sql = "Select "
        sql += " tb1.NENDO As tb1_NENDO"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += ",tb1.TCD As tb1_TCD"
        sql += ",tb1.HCD As tb1_HCD"
        sql += ",tb1.DIV As tb1_DIV"
        sql += ",tb1.DIV8 As tb1_DIV8"
        sql += ",tb1.CHKKEY As tb1_CHKKEY"
        sql += ",tb1.H0001 As tb1_H0001"
        sql += ",tb1.H0002 As tb1_H0002"
        sql += ",tb1.H0003 As tb1_H0003"
        sql += ",tb1.H0004 As tb1_H0004"
        sql += ",tb1.H0010 As tb1_H0010"
        sql += ",tb1.H0011 As tb1_H0011"
        sql += ",tb1.H0014 As tb1_H0014"
        sql += ",tb1.H0017 As tb1_H0017"

        sql += " from HENY102F21 As tb1"

        ' gikbn1 is pasted into the SQL as a literal, so only 0 or 1 can satisfy a branch: 0 keeps
        ' rows of InsurerNumber, 1 keeps rows whose insurer has SEL = 1 in 保険者マスタ, and any other
        ' value selects nothing. The last condition also keeps a row whose own H0011 is 0 when the
        ' row with the same keys at DIV+30 has a nonzero H0011.
        sql += "  where" _
            & " tb1.NENDO =  " & "'" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.H0010<>''" _
            & "  and  tb1.HCD between 300 and 887" _
            & "  and  tb1.DIV between 01 and 30" _
            & "  and  (tb1.H0011<>0 or ( (select H0011 from HENY102F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "
        Try
            drView = _database.ExecuteSql2(sql)
            If drView.HasRows = True Then
                While drView.Read
                    sql = "insert into HENY08WK("
                    sql += "  NENDO"
                    sql += " ,TUKI"
                    sql += " ,TCD"
                    sql += " ,HCD"
                    sql += " ,DIV"
                    sql += " ,GYO"
                    sql += " ,CHKKEY"
                    sql += " ,H0001"
                    sql += " ,H0002"
                    sql += " ,H0003"
                    sql += " ,H0004"
                    sql += " ,H0040"
                    sql += " ,H0042"
                    sql += " ,H0043"
                    sql += " ,H0044"
                    sql += " ,H0045"
                    sql += " ,H0047"
                    sql += " ,H0048"
                    sql += ")"
                    sql += " values("
                    sql += " '" & SqlText(drView("tb1_NENDO")) & "'"
                    ' TUKI is left null in every inserted row, while TCD and HCD on the next lines
                    ' go in unquoted as numbers.
                    sql += ",null"
                    sql += "," & drView("tb1_TCD").ToString
                    sql += "," & drView("tb1_HCD").ToString
                    ' DIV is stored shifted by 30, so source DIV 01 to 30 gives work rows with DIV
                    ' 31 to 60; for example DIV 05 is written as '35'.
                    sql += ",'" & drView("tb1_DIV") + 30 & "'"
                    ' GYO keeps DIV8 unchanged for DIV 01 to 06 and 16 to 21 and adds 30
                    ' otherwise, with the bounds written as two-digit text; for example DIV 03
                    ' with DIV8 4 gives 4, while DIV 10 with DIV8 4 gives 34.
                    sql += "," & If((drView("tb1_DIV") >= "01" And drView("tb1_DIV") <= "06") Or (drView("tb1_DIV") >= "16" And drView("tb1_DIV") <= "21"), drView("tb1_DIV8"), drView("tb1_DIV8") + 30)
                    sql += ",'" & SqlText(drView("tb1_CHKKEY")) & "'"
                    sql += ",'" & SqlText(drView("tb1_H0001")) & "'"
                    sql += ",'" & SqlText(drView("tb1_H0002")) & "'"
                    sql += ",'" & SqlText(drView("tb1_H0003")) & "'"
                    sql += ",'" & SqlText(drView("tb1_H0004")) & "'"
                    ' The source H0010 is stored in the H0040 column of the work row.
                    sql += ",'" & SqlText(drView("tb1_H0010")) & "'"
                    ' H0042 gets this row's H0011 minus H0014 plus the same difference that Refer2
                    ' returns for the companion row at DIV+30; because + and - bind tighter than
                    ' &, the arithmetic finishes before the text is appended. For example H0011
                    ' 500, H0014 100 and a companion difference of 50 give 450.
                    sql += "," & drView("tb1_H0011") - drView("tb1_H0014") + Refer2("HENY102F21", "H0011-H0014", "NENDO = " & "'" & SqlText(drView("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & drView("tb1_TCD") & " And " & "HCD" & " = " & drView("tb1_HCD") & " And " & "DIV" & " = " & (drView("tb1_DIV") + 30), "") + 0
                    ' H0043, H0044 and H0045 all start at 0.
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    ' H0047 takes H0017, with + 0 making it a number before it is quoted; H0048
                    ' then starts at 0.
                    sql += ",'" & drView("tb1_H0017") + 0 & "'"
                    sql += ",0"
                    sql += ");"
                    ' Each insert runs while the reader is still open, one statement per source
                    ' row.
                    _database.ExecuteSql(sql)
                End While
            End If
            ' Reached only after every insert has run, so the function returns True or throws and
            ' never returns False.
            blnRet = True
        Catch ex As Exception
            ' The underlying exception is kept as InnerException and the message is prefixed with
            ' the method name so the caller can tell which step failed.
            Throw New Exception("H0702Z更21 " & ex.Message, ex)
        Finally
            ' The reader is released on success and on failure; it is still Nothing if ExecuteSql2
            ' itself threw.
            If drView IsNot Nothing Then
                drView.Dispose()
            End If
        End Try
        Return blnRet
    End Function
    ''' <summary>
    ''' Fills the numbered column groups of HENY08021A from HENY08WK rows with DIV 10 to 18, issuing
    ''' one UPDATE per joined row; a HENY08021A row matched by several work rows is updated once per
    ''' match, each time in a different group.
    ''' </summary>
    Public Function H0702Z更22(gikbn1 As Integer) As Boolean
        Dim drView As Odbc.OdbcDataReader = Nothing
        Dim blnRet As Boolean = False
        Dim sql As String = ""
        Dim Sql_upd As String = ""

        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H2021 as tb1_H2021"
        sql += ",tb1.H2022 as tb1_H2022"
        sql += ",tb1.H2023 as tb1_H2023"
        sql += ",tb1.H2031 as tb1_H2031"
        sql += ",tb1.H2032 as tb1_H2032"
        sql += ",tb1.H2033 as tb1_H2033"
        sql += ",tb1.H200101 as tb1_H200101"
        sql += ",tb1.H200102 as tb1_H200102"
        sql += ",tb1.H200103 as tb1_H200103"
        sql += ",tb1.H200104 as tb1_H200104"
        sql += ",tb1.H200105 as tb1_H200105"
        sql += ",tb1.H200106 as tb1_H200106"
        sql += ",tb1.H200107 as tb1_H200107"
        sql += ",tb1.H200108 as tb1_H200108"
        sql += ",tb1.H200109 as tb1_H200109"
        sql += ",tb1.H200201 as tb1_H200201"
        sql += ",tb1.H200202 as tb1_H200202"
        sql += ",tb1.H200203 as tb1_H200203"
        sql += ",tb1.H200204 as tb1_H200204"
        sql += ",tb1.H200205 as tb1_H200205"
        sql += ",tb1.H200206 as tb1_H200206"
        sql += ",tb1.H200207 as tb1_H200207"
        sql += ",tb1.H200208 as tb1_H200208"
        sql += ",tb1.H200209 as tb1_H200209"
        sql += ",tb1.H200301 as tb1_H200301"
        sql += ",tb1.H200302 as tb1_H200302"
        sql += ",tb1.H200303 as tb1_H200303"
        sql += ",tb1.H200304 as tb1_H200304"
        sql += ",tb1.H200305 as tb1_H200305"
        sql += ",tb1.H200306 as tb1_H200306"
        sql += ",tb1.H200307 as tb1_H200307"
        sql += ",tb1.H200308 as tb1_H200308"
        sql += ",tb1.H200309 as tb1_H200309"
        sql += ",tb1.H200401 as tb1_H200401"
        sql += ",tb1.H200402 as tb1_H200402"
        sql += ",tb1.H200403 as tb1_H200403"
        sql += ",tb1.H200404 as tb1_H200404"
        sql += ",tb1.H200405 as tb1_H200405"
        sql += ",tb1.H200406 as tb1_H200406"
        sql += ",tb1.H200407 as tb1_H200407"
        sql += ",tb1.H200408 as tb1_H200408"
        sql += ",tb1.H200409 as tb1_H200409"
        sql += ",tb1.H204001 as tb1_H204001"
        sql += ",tb1.H204002 as tb1_H204002"
        sql += ",tb1.H204003 as tb1_H204003"
        sql += ",tb1.H204004 as tb1_H204004"
        sql += ",tb1.H204005 as tb1_H204005"
        sql += ",tb1.H204006 as tb1_H204006"
        sql += ",tb1.H204007 as tb1_H204007"
        sql += ",tb1.H204008 as tb1_H204008"
        sql += ",tb1.H204009 as tb1_H204009"
        sql += ",tb1.HGYO201 as tb1_HGYO201"
        sql += ",tb1.HGYO202 as tb1_HGYO202"
        sql += ",tb1.HGYO203 as tb1_HGYO203"
        sql += ",tb1.HGYO204 as tb1_HGYO204"
        sql += ",tb1.HGYO205 as tb1_HGYO205"
        sql += ",tb1.HGYO206 as tb1_HGYO206"
        sql += ",tb1.HGYO207 as tb1_HGYO207"
        sql += ",tb1.HGYO208 as tb1_HGYO208"
        sql += ",tb1.HGYO209 as tb1_HGYO209"
        sql += ",tb1.H204101 as tb1_H204101"
        sql += ",tb1.H204102 as tb1_H204102"
        sql += ",tb1.H204103 as tb1_H204103"
        sql += ",tb1.H204104 as tb1_H204104"
        sql += ",tb1.H204105 as tb1_H204105"
        sql += ",tb1.H204106 as tb1_H204106"
        sql += ",tb1.H204107 as tb1_H204107"
        sql += ",tb1.H204108 as tb1_H204108"
        sql += ",tb1.H204109 as tb1_H204109"

        sql += ",tb1.H204201 as tb1_H204201"
        sql += ",tb1.H204202 as tb1_H204202"
        sql += ",tb1.H204203 as tb1_H204203"
        sql += ",tb1.H204204 as tb1_H204204"
        sql += ",tb1.H204205 as tb1_H204205"
        sql += ",tb1.H204206 as tb1_H204206"
        sql += ",tb1.H204207 as tb1_H204207"
        sql += ",tb1.H204208 as tb1_H204208"
        sql += ",tb1.H204209 as tb1_H204209"
        sql += ",tb1.H204301 as tb1_H204301"
        sql += ",tb1.H204302 as tb1_H204302"
        sql += ",tb1.H204303 as tb1_H204303"
        sql += ",tb1.H204304 as tb1_H204304"
        sql += ",tb1.H204305 as tb1_H204305"
        sql += ",tb1.H204306 as tb1_H204306"
        sql += ",tb1.H204307 as tb1_H204307"
        sql += ",tb1.H204308 as tb1_H204308"
        sql += ",tb1.H204309 as tb1_H204309"
        sql += ",tb1.H204601 as tb1_H204601"
        sql += ",tb1.H204602 as tb1_H204602"
        sql += ",tb1.H204603 as tb1_H204603"
        sql += ",tb1.H204604 as tb1_H204604"
        sql += ",tb1.H204605 as tb1_H204605"
        sql += ",tb1.H204606 as tb1_H204606"
        sql += ",tb1.H204607 as tb1_H204607"
        sql += ",tb1.H204608 as tb1_H204608"
        sql += ",tb1.H204609 as tb1_H204609"
        sql += ",tb1.H204701 as tb1_H204701"
        sql += ",tb1.H204702 as tb1_H204702"
        sql += ",tb1.H204703 as tb1_H204703"
        sql += ",tb1.H204704 as tb1_H204704"
        sql += ",tb1.H204705 as tb1_H204705"
        sql += ",tb1.H204706 as tb1_H204706"
        sql += ",tb1.H204707 as tb1_H204707"
        sql += ",tb1.H204708 as tb1_H204708"
        sql += ",tb1.H204709 as tb1_H204709"
        sql += ",tb1.H2171 as tb1_H2171"
        sql += ",tb1.H2173 as tb1_H2173"
        sql += ",tb1.H2177 as tb1_H2177"
        sql += ",tb1.H2181 as tb1_H2181"
        sql += ",tb1.H2183 as tb1_H2183"
        sql += ",tb1.H2187 as tb1_H2187"
        ' Work-table columns are aliased tb2_ so that tb2.DIV stays separate from tb1.DIV.
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.H0001 as tb2_H0001"
        sql += ",tb2.H0002 as tb2_H0002"
        sql += ",tb2.H0003 as tb2_H0003"
        sql += ",tb2.H0004 as tb2_H0004"
        sql += ",tb2.H0040 as tb2_H0040"
        sql += ",tb2.GYO as tb2_GYO"
        sql += ",tb2.H0042 as tb2_H0042"
        sql += ",tb2.H0047 as tb2_H0047"

        sql += " from HENY08021A as tb1"

        ' The join matches on NENDO, TCD and HCD only, so every qualifying work row pairs with
        ' every HENY08021A row of the same insurer.
        sql += " inner join HENY08WK as tb2 on tb1.NENDO = " & " tb2.NENDO and tb1.TCD = " & " tb2.TCD and tb1.HCD = " & " tb2.HCD"

        ' Insurer selection works as in H0702Z更21: gikbn1 0 means InsurerNumber only, 1 means
        ' insurers with SEL = 1, and any other value selects nothing.
        sql += "  where" _
            & " tb1.NENDO =  " & "'" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
            & " and  tb1.NENDO = tb2.NENDO " _
            & " and  tb1.TCD = tb2.TCD" _
            & "  and  tb1.HCD = tb2.HCD" _
            & "  and  tb2.DIV >= 10" _
            & "  and  tb2.DIV <= 18"
        Try
            drView = _database.ExecuteSql2(sql)
            If drView.HasRows = True Then
                While drView.Read
                    Sql_upd = "UPDATE HENY08021A SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are set back to the values just read, so the
                    ' keys stay unchanged.
                    Sql_upd += " NENDO =  " & "'" & SqlText(drView("tb1_NENDO")) & "'"
                    Sql_upd += ",TCD =  " & drView("tb1_TCD")
                    Sql_upd += ",HCD =  " & drView("tb1_HCD")
                    Sql_upd += ",DIV =  " & drView("tb1_DIV")
                    Sql_upd += ",CHKKEY =  " & "'" & SqlText(drView("tb1_CHKKEY")) & "'"

                    ' Work DIV 10 to 18 maps to suffix 1 to 9, formatted as two digits; for
                    ' example DIV 12 gives 3, so the columns written are H200103, H200203,
                    ' H200303, H200403, H204003, HGYO203, H204103 and H204603.
                    Dim colSuffix As Integer = drView("tb2_DIV") - 9
                    ' Text values go through SqlText and are quoted, while GYO, H0042 and H0047
                    ' below are appended bare as numbers.
                    Sql_upd += ",H2001" & colSuffix.ToString("d2") & "=" & "'" & SqlText(drView("tb2_H0001")) & "'"
                    Sql_upd += ",H2002" & colSuffix.ToString("d2") & "=" & "'" & SqlText(drView("tb2_H0002")) & "'"
                    Sql_upd += ",H2003" & colSuffix.ToString("d2") & "=" & "'" & SqlText(drView("tb2_H0003")) & "'"
                    Sql_upd += ",H2004" & colSuffix.ToString("d2") & "=" & "'" & SqlText(drView("tb2_H0004")) & "'"
                    Sql_upd += ",H2040" & colSuffix.ToString("d2") & "=" & "'" & SqlText(drView("tb2_H0040")) & "'"

                    ' GYO, H0042 and H0047 land in HGYO2nn, H2041nn and H2046nn, so work column
                    ' names and target column names differ.
                    Sql_upd += ",HGYO2" & colSuffix.ToString("d2") & "=" & drView("tb2_GYO")
                    Sql_upd += ",H2041" & colSuffix.ToString("d2") & "=" & drView("tb2_H0042")
                    Sql_upd += ",H2046" & colSuffix.ToString("d2") & "=" & drView("tb2_H0047")

                    ' H2171 to H2187 are rewritten with the values just read, leaving them
                    ' unchanged.
                    Sql_upd += ",H2171 =  " & drView("tb1_H2171")
                    Sql_upd += ",H2173 =  " & drView("tb1_H2173")
                    Sql_upd += ",H2177 =  " & drView("tb1_H2177")
                    Sql_upd += ",H2181 =  " & drView("tb1_H2181")
                    Sql_upd += ",H2183 =  " & drView("tb1_H2183")
                    Sql_upd += ",H2187 =  " & drView("tb1_H2187")

                    ' PKSEQ limits each UPDATE to the single HENY08021A row the reader returned.
                    Sql_upd += " where" & " PKSEQ = " & drView("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(Sql_upd)
                End While
            End If
            ' As in H0702Z更21, True is returned only after all updates ran; a failure is rethrown
            ' with this method's name instead.
            blnRet = True
        Catch ex As Exception
            Throw New Exception("H0702Z更22 " & ex.Message, ex)
        Finally
            If drView IsNot Nothing Then
                drView.Dispose()
            End If
        End Try

        Return blnRet
    End Function
#End Region
End Class
