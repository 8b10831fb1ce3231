' Rebuilds check-sheet data for the fiscal year, prefecture and insurer scope held on the class
' (FiscalYear, PrefectureNumber, InsurerNumber) by running SQL through _database. J06021更41
' empties the JISY07WK work table and refills it from JISY09F41 rows, while J06021更42 resets the
' DIV 00 rows of JISY07022 in place. Both use the same scope filter driven by gikbn1: 0 limits
' rows to the single InsurerNumber, and 1 takes every insurer whose 保険者マスタ SEL is 1. Each reads
' through an ODBC reader from ExecuteSql2 and issues one statement per row read. Each disposes the
' reader in Finally and rethrows any failure with its own name prefixed.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 包括点検対象　点検票４１
    ''' </summary>
    Public Function J06021更41(gikbn1 As Integer) As Boolean
        ' Copies qualifying JISY09F41 rows into the freshly emptied JISY07WK, folding each DIV
        ' 1–18 row together with its partner row at DIV+18.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False


        ' The work table is emptied before the Try, so it is cleared even when the select finds
        ' nothing. A failure here reaches the caller without the method-name prefix added in the
        ' Catch.
        _database.ExecuteSql("Delete From JISY07WK")

        Dim SQL As String
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.J0001 as tb1_J0001"
        SQL += ",tb1.J0002 as tb1_J0002"
        SQL += ",tb1.J0003 as tb1_J0003"
        SQL += ",tb1.J0004 as tb1_J0004"
        SQL += ",tb1.J0010 as tb1_J0010"
        SQL += ",tb1.J0011 as tb1_J0011"
        SQL += ",tb1.J0014 as tb1_J0014"
        SQL += ",tb1.J0017 as tb1_J0017"
        SQL += " from JISY09F41 as tb1"
        ' With gikbn1 = 0 only rows of InsurerNumber qualify; with 1, rows of any insurer flagged
        ' SEL = 1 in 保険者マスタ under the same TCD; any other value matches no rows. Rows also need a
        ' non-empty J0010, HCD 300–887 and DIV 1–18. They pass when either their own J0011 or the
        ' J0011 of the partner row at DIV+18 is non-zero, e.g. DIV 5 with J0011 = 0 still
        ' qualifies if DIV 23 has J0011 = 7.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.J0010<>''  and  tb1.HCD between 300 and 887  and  tb1.DIV between 01 and 18  and  (tb1.J0011<>0  or  ( (select J0011 from JISY09F41 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            dr = _database.ExecuteSql2(SQL)
            ' When no rows match, nothing is inserted and the method still returns True.
            If dr.HasRows = True Then
                While dr.Read
                    Dim SQL_Insert As String
                    SQL_Insert = "insert into JISY07WK("
                    SQL_Insert += "  NENDO"
                    SQL_Insert += " ,TUKI"
                    SQL_Insert += " ,TCD"
                    SQL_Insert += " ,HCD"
                    SQL_Insert += " ,DIV"
                    SQL_Insert += " ,CHKKEY"
                    SQL_Insert += " ,J0001"
                    SQL_Insert += " ,J0002"
                    SQL_Insert += " ,J0003"
                    SQL_Insert += " ,J0004"
                    SQL_Insert += " ,J0040"
                    SQL_Insert += " ,J0041"
                    SQL_Insert += " ,J0042"
                    SQL_Insert += " ,J0044"
                    SQL_Insert += " ,J0045"
                    SQL_Insert += ")"

                    SQL_Insert += " values("
                    SQL_Insert += " '" & SqlText(dr("tb1_NENDO")) & "'"
                    ' A null TUKI is written as SQL null; the other text values go through SqlText
                    ' inside quotes, while TCD and HCD are written unquoted as numbers.
                    SQL_Insert += "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & SqlText(dr("tb1_TUKI")) & "'")
                    SQL_Insert += "," & dr("tb1_TCD").ToString
                    SQL_Insert += "," & dr("tb1_HCD").ToString
                    SQL_Insert += ",'" & SqlText(dr("tb1_DIV")) & "'"
                    SQL_Insert += ",'" & SqlText(dr("tb1_CHKKEY")) & "'"
                    SQL_Insert += ",'" & SqlText(dr("tb1_J0001")) & "'"
                    SQL_Insert += ",'" & SqlText(dr("tb1_J0002")) & "'"
                    SQL_Insert += ",'" & SqlText(dr("tb1_J0003")) & "'"
                    SQL_Insert += ",'" & SqlText(dr("tb1_J0004")) & "'"
                    ' The source row's J0010 is stored into J0040 of the work table.
                    SQL_Insert += ",'" & SqlText(dr("tb1_J0010")) & "'"
                    ' J0041 is this row's J0011 minus J0014, plus the J0011-J0014 that Refer2
                    ' evaluates on the partner row with the same NENDO, TCD and HCD and DIV+18, so
                    ' both halves of a pair land in the DIV 1–18 row; e.g. 10-3 here and 5-1 on
                    ' the partner give 11.
                    SQL_Insert += "," & (dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY09F41", "J0011-J0014", ("NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 18)), "") + 0)
                    ' J0042 and J0045 start at zero.
                    SQL_Insert += ",0" '残
                    ' J0044 takes J0017 written as quoted text.
                    SQL_Insert += ",'" & (dr("tb1_J0017") + 0) & "'"
                    SQL_Insert += ",0"
                    SQL_Insert += ");"

                    _database.ExecuteSql(SQL_Insert)

                End While

            End If
            ' Reaching this line is the only way rtn becomes True; errors leave through the
            ' rethrow instead of returning False.
            rtn = True

        Catch ex As Exception
            ' The message is prefixed with the method name while the original exception is kept as
            ' the inner exception.
            Throw New Exception("J06021更41 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return rtn

    End Function
    ''' <summary>
    ''' Clears the DIV 00 rows of JISY07022 in the same gikbn1 scope as J06021更41: each matched row
    ''' is rewritten by PKSEQ with its text items blanked and its numeric items set to zero.
    ''' </summary>
    Public Function J06021更42(gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim SQL As String
        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.J400101 as tb1_J400101"
        SQL += ",tb1.J400102 as tb1_J400102"
        SQL += ",tb1.J400103 as tb1_J400103"
        SQL += ",tb1.J400104 as tb1_J400104"
        SQL += ",tb1.J400105 as tb1_J400105"
        SQL += ",tb1.J400106 as tb1_J400106"
        SQL += ",tb1.J400107 as tb1_J400107"
        SQL += ",tb1.J400201 as tb1_J400201"
        SQL += ",tb1.J400202 as tb1_J400202"
        SQL += ",tb1.J400203 as tb1_J400203"
        SQL += ",tb1.J400204 as tb1_J400204"
        SQL += ",tb1.J400205 as tb1_J400205"
        SQL += ",tb1.J400206 as tb1_J400206"
        SQL += ",tb1.J400207 as tb1_J400207"
        SQL += ",tb1.J400301 as tb1_J400301"
        SQL += ",tb1.J400302 as tb1_J400302"
        SQL += ",tb1.J400303 as tb1_J400303"
        SQL += ",tb1.J400304 as tb1_J400304"
        SQL += ",tb1.J400305 as tb1_J400305"
        SQL += ",tb1.J400306 as tb1_J400306"
        SQL += ",tb1.J400307 as tb1_J400307"
        SQL += ",tb1.J400401 as tb1_J400401"
        SQL += ",tb1.J400402 as tb1_J400402"
        SQL += ",tb1.J400403 as tb1_J400403"
        SQL += ",tb1.J400404 as tb1_J400404"
        SQL += ",tb1.J400405 as tb1_J400405"
        SQL += ",tb1.J400406 as tb1_J400406"
        SQL += ",tb1.J400407 as tb1_J400407"
        SQL += ",tb1.J404001 as tb1_J404001"
        SQL += ",tb1.J404002 as tb1_J404002"
        SQL += ",tb1.J404003 as tb1_J404003"
        SQL += ",tb1.J404004 as tb1_J404004"
        SQL += ",tb1.J404005 as tb1_J404005"
        SQL += ",tb1.J404006 as tb1_J404006"
        SQL += ",tb1.J404007 as tb1_J404007"
        SQL += ",tb1.J404101 as tb1_J404101"
        SQL += ",tb1.J404102 as tb1_J404102"
        SQL += ",tb1.J404103 as tb1_J404103"
        SQL += ",tb1.J404104 as tb1_J404104"
        SQL += ",tb1.J404105 as tb1_J404105"
        SQL += ",tb1.J404106 as tb1_J404106"
        SQL += ",tb1.J404107 as tb1_J404107"
        SQL += ",tb1.J404401 as tb1_J404401"
        SQL += ",tb1.J404402 as tb1_J404402"
        SQL += ",tb1.J404403 as tb1_J404403"
        SQL += ",tb1.J404404 as tb1_J404404"
        SQL += ",tb1.J404405 as tb1_J404405"
        SQL += ",tb1.J404406 as tb1_J404406"
        SQL += ",tb1.J404407 as tb1_J404407"
        SQL += ",tb1.J404501 as tb1_J404501"
        SQL += ",tb1.J404502 as tb1_J404502"
        SQL += ",tb1.J404503 as tb1_J404503"
        SQL += ",tb1.J404504 as tb1_J404504"
        SQL += ",tb1.J404505 as tb1_J404505"
        SQL += ",tb1.J404506 as tb1_J404506"
        SQL += ",tb1.J404507 as tb1_J404507"
        SQL += " from JISY07022 as tb1"
        ' Unlike J06021更41 there is no HCD range or J0010/J0011 filter here; only DIV 00 rows are
        ' selected, and a gikbn1 other than 0 or 1 selects nothing.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.DIV = 00 "

        Try
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows = True Then
                While dr.Read
                    Dim SQL_UpDate As String
                    SQL_UpDate = "UPDATE JISY07022 SET "

                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row's key data stay as they were; TUKI is not part of the update.
                    SQL_UpDate += " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    SQL_UpDate += ",TCD =  " & dr("tb1_TCD")
                    SQL_UpDate += ",HCD =  " & dr("tb1_HCD")
                    SQL_UpDate += ",DIV =  " & dr("tb1_DIV")
                    SQL_UpDate += ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"

                    ' The J4001xx–J4004xx and J4040xx groups are emptied to '' across all seven
                    ' positions.
                    SQL_UpDate += ",J400101 =  ''"
                    SQL_UpDate += ",J400102 =  ''"
                    SQL_UpDate += ",J400103 =  ''"
                    SQL_UpDate += ",J400104 =  ''"
                    SQL_UpDate += ",J400105 =  ''"
                    SQL_UpDate += ",J400106 =  ''"
                    SQL_UpDate += ",J400107 =  ''"
                    SQL_UpDate += ",J400201 =  ''"
                    SQL_UpDate += ",J400202 =  ''"
                    SQL_UpDate += ",J400203 =  ''"
                    SQL_UpDate += ",J400204 =  ''"
                    SQL_UpDate += ",J400205 =  ''"
                    SQL_UpDate += ",J400206 =  ''"
                    SQL_UpDate += ",J400207 =  ''"
                    SQL_UpDate += ",J400301 =  ''"
                    SQL_UpDate += ",J400302 =  ''"
                    SQL_UpDate += ",J400303 =  ''"
                    SQL_UpDate += ",J400304 =  ''"
                    SQL_UpDate += ",J400305 =  ''"
                    SQL_UpDate += ",J400306 =  ''"
                    SQL_UpDate += ",J400307 =  ''"
                    SQL_UpDate += ",J400401 =  ''"
                    SQL_UpDate += ",J400402 =  ''"
                    SQL_UpDate += ",J400403 =  ''"
                    SQL_UpDate += ",J400404 =  ''"
                    SQL_UpDate += ",J400405 =  ''"
                    SQL_UpDate += ",J400406 =  ''"
                    SQL_UpDate += ",J400407 =  ''"

                    SQL_UpDate += ",J404001 =  ''"
                    SQL_UpDate += ",J404002 =  ''"
                    SQL_UpDate += ",J404003 =  ''"
                    SQL_UpDate += ",J404004 =  ''"
                    SQL_UpDate += ",J404005 =  ''"
                    SQL_UpDate += ",J404006 =  ''"
                    SQL_UpDate += ",J404007 =  ''"

                    ' The J4041xx, J4044xx and J4045xx groups are set to numeric 0 rather than an
                    ' empty string.
                    SQL_UpDate += ",J404101 =  " & 0
                    SQL_UpDate += ",J404102 =  " & 0
                    SQL_UpDate += ",J404103 =  " & 0
                    SQL_UpDate += ",J404104 =  " & 0
                    SQL_UpDate += ",J404105 =  " & 0
                    SQL_UpDate += ",J404106 =  " & 0
                    SQL_UpDate += ",J404107 =  " & 0
                    SQL_UpDate += ",J404401 =  " & 0
                    SQL_UpDate += ",J404402 =  " & 0
                    SQL_UpDate += ",J404403 =  " & 0
                    SQL_UpDate += ",J404404 =  " & 0
                    SQL_UpDate += ",J404405 =  " & 0
                    SQL_UpDate += ",J404406 =  " & 0
                    SQL_UpDate += ",J404407 =  " & 0
                    SQL_UpDate += ",J404501 =  " & 0
                    SQL_UpDate += ",J404502 =  " & 0
                    SQL_UpDate += ",J404503 =  " & 0
                    SQL_UpDate += ",J404504 =  " & 0
                    SQL_UpDate += ",J404505 =  " & 0
                    SQL_UpDate += ",J404506 =  " & 0
                    SQL_UpDate += ",J404507 =  " & 0

                    ' PKSEQ alone identifies the row to update, one UPDATE per row read.
                    SQL_UpDate += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL_UpDate)
                End While
            End If
            rtn = True

        Catch ex As Exception
            ' As in J06021更41, the method name is prefixed and the original exception kept as the
            ' inner exception.
            Throw New Exception("J06021更42 " & ex.Message, ex)
        Finally
            ' The reader is released here even when an UPDATE fails partway through the loop.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return rtn

    End Function
End Class
