Imports System.Data.Odbc

Partial Public Class ClsKousinJ
#Region "メンバー宣言"
#End Region

#Region "後期高齢者第１四半期分を更正する"
    ''' <summary>
    ''' Clears the quarterly columns 01 to 07 of the DIV 6 rows: text items become '' and amount
    ''' columns become 0. J060112更43 only writes the suffixes that have a work row, so any suffix it
    ''' skips keeps the values written here.
    ''' </summary>
    Public Function J060112更42(gikbn1 As Integer) As Boolean

        ' dataReader stays Nothing until ExecuteSql2 returns, which lets the Finally block tell
        ' whether a reader was ever opened before a failure.
        Dim dataReader As OdbcDataReader = Nothing

        ' success is declared outside the Try so that the Return after the Finally block can read
        ' it.
        Dim success As Boolean = False
        ' strSQL holds the single SELECT that drives the loop, built once before the Try.
        Dim strSQL As String
        ' sqlstr is rebuilt from the start for every row read, so nothing from one row's UPDATE
        ' carries into the next.
        Dim sqlstr As String

        ' Every selected column gets a tb1_ alias, and the loop reads fields only by these alias
        ' names, so renaming an alias here needs the same change wherever the reader is indexed.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J400101 as tb1_J400101"
        strSQL &= ",tb1.J400102 as tb1_J400102"
        strSQL &= ",tb1.J400103 as tb1_J400103"
        strSQL &= ",tb1.J400104 as tb1_J400104"
        strSQL &= ",tb1.J400105 as tb1_J400105"
        strSQL &= ",tb1.J400106 as tb1_J400106"
        strSQL &= ",tb1.J400107 as tb1_J400107"
        strSQL &= ",tb1.J400201 as tb1_J400201"
        strSQL &= ",tb1.J400202 as tb1_J400202"
        strSQL &= ",tb1.J400203 as tb1_J400203"
        strSQL &= ",tb1.J400204 as tb1_J400204"
        strSQL &= ",tb1.J400205 as tb1_J400205"
        strSQL &= ",tb1.J400206 as tb1_J400206"
        strSQL &= ",tb1.J400207 as tb1_J400207"
        strSQL &= ",tb1.J400301 as tb1_J400301"
        strSQL &= ",tb1.J400302 as tb1_J400302"
        strSQL &= ",tb1.J400303 as tb1_J400303"
        strSQL &= ",tb1.J400304 as tb1_J400304"
        strSQL &= ",tb1.J400305 as tb1_J400305"
        strSQL &= ",tb1.J400306 as tb1_J400306"
        strSQL &= ",tb1.J400307 as tb1_J400307"
        strSQL &= ",tb1.J400401 as tb1_J400401"
        strSQL &= ",tb1.J400402 as tb1_J400402"
        strSQL &= ",tb1.J400403 as tb1_J400403"
        strSQL &= ",tb1.J400404 as tb1_J400404"
        strSQL &= ",tb1.J400405 as tb1_J400405"
        strSQL &= ",tb1.J400406 as tb1_J400406"
        strSQL &= ",tb1.J400407 as tb1_J400407"
        strSQL &= ",tb1.J404001 as tb1_J404001"
        strSQL &= ",tb1.J404002 as tb1_J404002"
        strSQL &= ",tb1.J404003 as tb1_J404003"
        strSQL &= ",tb1.J404004 as tb1_J404004"
        strSQL &= ",tb1.J404005 as tb1_J404005"
        strSQL &= ",tb1.J404006 as tb1_J404006"
        strSQL &= ",tb1.J404007 as tb1_J404007"
        strSQL &= ",tb1.J404101 as tb1_J404101"
        strSQL &= ",tb1.J404102 as tb1_J404102"
        strSQL &= ",tb1.J404103 as tb1_J404103"
        strSQL &= ",tb1.J404104 as tb1_J404104"
        strSQL &= ",tb1.J404105 as tb1_J404105"
        strSQL &= ",tb1.J404106 as tb1_J404106"
        strSQL &= ",tb1.J404107 as tb1_J404107"
        strSQL &= ",tb1.J404401 as tb1_J404401"
        strSQL &= ",tb1.J404402 as tb1_J404402"
        strSQL &= ",tb1.J404403 as tb1_J404403"
        strSQL &= ",tb1.J404404 as tb1_J404404"
        strSQL &= ",tb1.J404405 as tb1_J404405"
        strSQL &= ",tb1.J404406 as tb1_J404406"
        strSQL &= ",tb1.J404407 as tb1_J404407"
        strSQL &= ",tb1.J404501 as tb1_J404501"
        strSQL &= ",tb1.J404502 as tb1_J404502"
        strSQL &= ",tb1.J404503 as tb1_J404503"
        strSQL &= ",tb1.J404504 as tb1_J404504"
        strSQL &= ",tb1.J404505 as tb1_J404505"
        strSQL &= ",tb1.J404506 as tb1_J404506"
        strSQL &= ",tb1.J404507 as tb1_J404507"
        strSQL &= ",tb1.J434101 as tb1_J434101"
        strSQL &= ",tb1.J434102 as tb1_J434102"
        strSQL &= ",tb1.J434103 as tb1_J434103"
        strSQL &= ",tb1.J434104 as tb1_J434104"
        strSQL &= ",tb1.J434105 as tb1_J434105"
        strSQL &= ",tb1.J434106 as tb1_J434106"
        strSQL &= ",tb1.J434107 as tb1_J434107"
        strSQL &= ",tb1.J434501 as tb1_J434501"
        strSQL &= ",tb1.J434502 as tb1_J434502"
        strSQL &= ",tb1.J434503 as tb1_J434503"
        strSQL &= ",tb1.J434504 as tb1_J434504"
        strSQL &= ",tb1.J434505 as tb1_J434505"
        strSQL &= ",tb1.J434506 as tb1_J434506"
        strSQL &= ",tb1.J434507 as tb1_J434507"
        strSQL &= ",tb1.J464101 as tb1_J464101"
        strSQL &= ",tb1.J464102 as tb1_J464102"
        strSQL &= ",tb1.J464103 as tb1_J464103"
        strSQL &= ",tb1.J464104 as tb1_J464104"
        strSQL &= ",tb1.J464105 as tb1_J464105"
        strSQL &= ",tb1.J464106 as tb1_J464106"
        strSQL &= ",tb1.J464107 as tb1_J464107"
        strSQL &= ",tb1.J464501 as tb1_J464501"
        strSQL &= ",tb1.J464502 as tb1_J464502"
        strSQL &= ",tb1.J464503 as tb1_J464503"
        strSQL &= ",tb1.J464504 as tb1_J464504"
        strSQL &= ",tb1.J464505 as tb1_J464505"
        strSQL &= ",tb1.J464506 as tb1_J464506"
        strSQL &= ",tb1.J464507 as tb1_J464507"
        ' JISY07012 is both the table read here and the table the loop updates, and each row is
        ' matched back by its PKSEQ.
        strSQL &= " from JISY07012 as tb1"
        ' gikbn1 = 0 limits the rows to InsurerNumber. gikbn1 = 1 takes every insurer whose
        ' 保険者マスタ.SEL is 1. Any other value matches no rows, and the method still returns True.
        strSQL &=
            "  where tb1.NENDO =  '" & FiscalYear & "'" & _
            "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD" & _
            "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
            "  and  tb1.DIV = 06 "

        ' Everything from the query to the last UPDATE sits inside this Try, so a failing UPDATE
        ' stops the remaining rows. No transaction is opened here, so rows already updated before
        ' the failure stay as written.
        Try

            ' ExecuteSql2 must return an OdbcDataReader; otherwise the CType here throws.
            dataReader = CType(_database.ExecuteSql2(strSQL), OdbcDataReader)

            ' With an empty result the loop is skipped entirely and execution goes straight on to
            ' setting success.
            If dataReader.HasRows Then
                ' Each Read advances to the next DIV 6 row that passed the insurer filter, and
                ' produces exactly one UPDATE statement.
                Do While dataReader.Read()

                    ' The key and check columns are rewritten with the values just read, so they
                    ' do not change. Only PKSEQ identifies the row being updated.
                    sqlstr = "UPDATE JISY07012 SET "

                    ' NENDO and CHKKEY are written as quoted text after QuoteText, while TCD, HCD
                    ' and DIV are written bare, so those three must render as plain numbers in
                    ' SQL.
                    sqlstr += " NENDO =  '" & QuoteText(dataReader("tb1_NENDO")) & "'"
                    sqlstr += ",TCD =  " & dataReader("tb1_TCD")
                    sqlstr += ",HCD =  " & dataReader("tb1_HCD")
                    sqlstr += ",DIV =  " & dataReader("tb1_DIV")
                    sqlstr += ",CHKKEY =  '" & QuoteText(dataReader("tb1_CHKKEY")) & "'"
                    ' The J4001 to J4004 groups, suffixes 01 to 07, are the text items that
                    ' J060112更43 refills from JISY07WK columns J0001 to J0004.
                    sqlstr += ",J400101 =  ''"
                    sqlstr += ",J400102 =  ''"
                    sqlstr += ",J400103 =  ''"
                    sqlstr += ",J400104 =  ''"
                    sqlstr += ",J400105 =  ''"
                    sqlstr += ",J400106 =  ''"
                    sqlstr += ",J400107 =  ''"
                    sqlstr += ",J400201 =  ''"
                    sqlstr += ",J400202 =  ''"
                    sqlstr += ",J400203 =  ''"
                    sqlstr += ",J400204 =  ''"
                    sqlstr += ",J400205 =  ''"
                    sqlstr += ",J400206 =  ''"
                    sqlstr += ",J400207 =  ''"
                    sqlstr += ",J400301 =  ''"
                    sqlstr += ",J400302 =  ''"
                    sqlstr += ",J400303 =  ''"
                    sqlstr += ",J400304 =  ''"
                    sqlstr += ",J400305 =  ''"
                    sqlstr += ",J400306 =  ''"
                    sqlstr += ",J400307 =  ''"
                    sqlstr += ",J400401 =  ''"
                    sqlstr += ",J400402 =  ''"
                    sqlstr += ",J400403 =  ''"
                    sqlstr += ",J400404 =  ''"
                    sqlstr += ",J400405 =  ''"
                    sqlstr += ",J400406 =  ''"
                    sqlstr += ",J400407 =  ''"
                    ' J4040 suffixes 01 to 07 are refilled by J060112更43 from JISY07WK.J0040,
                    ' which J060112更41 copied from JISY08F41.J0010.
                    sqlstr += ",J404001 =  ''"
                    sqlstr += ",J404002 =  ''"
                    sqlstr += ",J404003 =  ''"
                    sqlstr += ",J404004 =  ''"
                    sqlstr += ",J404005 =  ''"
                    sqlstr += ",J404006 =  ''"
                    sqlstr += ",J404007 =  ''"
                    ' Amount columns are reset to the number 0, while the text items above are
                    ' reset to an empty string.
                    sqlstr += ",J404101 =  " & 0
                    sqlstr += ",J404102 =  " & 0
                    sqlstr += ",J404103 =  " & 0
                    sqlstr += ",J404104 =  " & 0
                    sqlstr += ",J404105 =  " & 0
                    sqlstr += ",J404106 =  " & 0
                    sqlstr += ",J404107 =  " & 0
                    ' The J4044 group receives the rounded coefficient that J060112更43 takes from
                    ' JISY07WK.J0044.
                    sqlstr += ",J404401 =  " & 0
                    sqlstr += ",J404402 =  " & 0
                    sqlstr += ",J404403 =  " & 0
                    sqlstr += ",J404404 =  " & 0
                    sqlstr += ",J404405 =  " & 0
                    sqlstr += ",J404406 =  " & 0
                    sqlstr += ",J404407 =  " & 0
                    ' The J4045 group receives the product of the J4041 amount and that
                    ' coefficient in J060112更43.
                    sqlstr += ",J404501 =  " & 0
                    sqlstr += ",J404502 =  " & 0
                    sqlstr += ",J404503 =  " & 0
                    sqlstr += ",J404504 =  " & 0
                    sqlstr += ",J404505 =  " & 0
                    sqlstr += ",J404506 =  " & 0
                    sqlstr += ",J404507 =  " & 0
                    ' The J4341 and J4345 groups are the amount and product pair that J060112更43
                    ' fills from JISY07WK.J0341.
                    sqlstr += ",J434101 =  " & 0
                    sqlstr += ",J434102 =  " & 0
                    sqlstr += ",J434103 =  " & 0
                    sqlstr += ",J434104 =  " & 0
                    sqlstr += ",J434105 =  " & 0
                    sqlstr += ",J434106 =  " & 0
                    sqlstr += ",J434107 =  " & 0
                    sqlstr += ",J434501 =  " & 0
                    sqlstr += ",J434502 =  " & 0
                    sqlstr += ",J434503 =  " & 0
                    sqlstr += ",J434504 =  " & 0
                    sqlstr += ",J434505 =  " & 0
                    sqlstr += ",J434506 =  " & 0
                    sqlstr += ",J434507 =  " & 0
                    ' The J4641 and J4645 groups are the pair filled from JISY07WK.J0641, again
                    ' using the same coefficient.
                    sqlstr += ",J464101 =  " & 0
                    sqlstr += ",J464102 =  " & 0
                    sqlstr += ",J464103 =  " & 0
                    sqlstr += ",J464104 =  " & 0
                    sqlstr += ",J464105 =  " & 0
                    sqlstr += ",J464106 =  " & 0
                    sqlstr += ",J464107 =  " & 0
                    sqlstr += ",J464501 =  " & 0
                    sqlstr += ",J464502 =  " & 0
                    sqlstr += ",J464503 =  " & 0
                    sqlstr += ",J464504 =  " & 0
                    sqlstr += ",J464505 =  " & 0
                    sqlstr += ",J464506 =  " & 0
                    sqlstr += ",J464507 =  " & 0
                    sqlstr += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs at once, while the reader is still positioned on that
                    ' row, rather than being collected and run after the loop.
                    _database.ExecuteSql(sqlstr)

                Loop
            End If
            ' success is set only after every row is processed. A failure throws instead, so a
            ' normal return is always True, including when no rows match.
            success = True

        Catch ex As Exception

            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J060112更42 " + ex.Message, ex)

        Finally

            ' The reader is disposed on both the success path and the failure path.
            If dataReader IsNot Nothing Then dataReader.Dispose()

        End Try

        ' The Finally block has already disposed the reader by the time this value is returned.
        Return success

    End Function
#End Region

#Region "後期高齢者第１四半期を更正する"
    ''' <summary>
    ''' Refills the DIV 6 rows from JISY07WK for the same year, prefecture and insurer selection as
    ''' J060112更42. Each amount is stored as is, and its product with the rounded coefficient is
    ''' stored in the matching 45 column.
    ''' </summary>
    Public Function J060112更43(gikbn1 As Integer) As Boolean

        ' As in J060112更42, the reader starts as Nothing so the Finally block disposes only a
        ' reader that was actually opened.
        Dim dataReader As OdbcDataReader = Nothing

        ' success is set only after the last joined row has been written.
        Dim success As Boolean = False
        Dim strSQL As String
        ' sqlstr holds one UPDATE per joined row, and that UPDATE covers only the column suffix of
        ' that row's work DIV.
        Dim sqlstr As String

        ' tb1 columns carry a tb1_ alias and JISY07WK columns a tb2_ alias, so the two DIV values
        ' can be read separately in the loop.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J400101 as tb1_J400101"
        strSQL &= ",tb1.J400102 as tb1_J400102"
        strSQL &= ",tb1.J400103 as tb1_J400103"
        strSQL &= ",tb1.J400104 as tb1_J400104"
        strSQL &= ",tb1.J400105 as tb1_J400105"
        strSQL &= ",tb1.J400106 as tb1_J400106"
        strSQL &= ",tb1.J400107 as tb1_J400107"
        strSQL &= ",tb1.J400201 as tb1_J400201"
        strSQL &= ",tb1.J400202 as tb1_J400202"
        strSQL &= ",tb1.J400203 as tb1_J400203"
        strSQL &= ",tb1.J400204 as tb1_J400204"
        strSQL &= ",tb1.J400205 as tb1_J400205"
        strSQL &= ",tb1.J400206 as tb1_J400206"
        strSQL &= ",tb1.J400207 as tb1_J400207"
        strSQL &= ",tb1.J400301 as tb1_J400301"
        strSQL &= ",tb1.J400302 as tb1_J400302"
        strSQL &= ",tb1.J400303 as tb1_J400303"
        strSQL &= ",tb1.J400304 as tb1_J400304"
        strSQL &= ",tb1.J400305 as tb1_J400305"
        strSQL &= ",tb1.J400306 as tb1_J400306"
        strSQL &= ",tb1.J400307 as tb1_J400307"
        strSQL &= ",tb1.J400401 as tb1_J400401"
        strSQL &= ",tb1.J400402 as tb1_J400402"
        strSQL &= ",tb1.J400403 as tb1_J400403"
        strSQL &= ",tb1.J400404 as tb1_J400404"
        strSQL &= ",tb1.J400405 as tb1_J400405"
        strSQL &= ",tb1.J400406 as tb1_J400406"
        strSQL &= ",tb1.J400407 as tb1_J400407"
        strSQL &= ",tb1.J404001 as tb1_J404001"
        strSQL &= ",tb1.J404002 as tb1_J404002"
        strSQL &= ",tb1.J404003 as tb1_J404003"
        strSQL &= ",tb1.J404004 as tb1_J404004"
        strSQL &= ",tb1.J404005 as tb1_J404005"
        strSQL &= ",tb1.J404006 as tb1_J404006"
        strSQL &= ",tb1.J404007 as tb1_J404007"
        strSQL &= ",tb1.J404101 as tb1_J404101"
        strSQL &= ",tb1.J404102 as tb1_J404102"
        strSQL &= ",tb1.J404103 as tb1_J404103"
        strSQL &= ",tb1.J404104 as tb1_J404104"
        strSQL &= ",tb1.J404105 as tb1_J404105"
        strSQL &= ",tb1.J404106 as tb1_J404106"
        strSQL &= ",tb1.J404107 as tb1_J404107"
        strSQL &= ",tb1.J404401 as tb1_J404401"
        strSQL &= ",tb1.J404402 as tb1_J404402"
        strSQL &= ",tb1.J404403 as tb1_J404403"
        strSQL &= ",tb1.J404404 as tb1_J404404"
        strSQL &= ",tb1.J404405 as tb1_J404405"
        strSQL &= ",tb1.J404406 as tb1_J404406"
        strSQL &= ",tb1.J404407 as tb1_J404407"
        strSQL &= ",tb1.J404501 as tb1_J404501"
        strSQL &= ",tb1.J404502 as tb1_J404502"
        strSQL &= ",tb1.J404503 as tb1_J404503"
        strSQL &= ",tb1.J404504 as tb1_J404504"
        strSQL &= ",tb1.J404505 as tb1_J404505"
        strSQL &= ",tb1.J404506 as tb1_J404506"
        strSQL &= ",tb1.J404507 as tb1_J404507"
        strSQL &= ",tb1.J434101 as tb1_J434101"
        strSQL &= ",tb1.J434102 as tb1_J434102"
        strSQL &= ",tb1.J434103 as tb1_J434103"
        strSQL &= ",tb1.J434104 as tb1_J434104"
        strSQL &= ",tb1.J434105 as tb1_J434105"
        strSQL &= ",tb1.J434106 as tb1_J434106"
        strSQL &= ",tb1.J434107 as tb1_J434107"
        strSQL &= ",tb1.J434501 as tb1_J434501"
        strSQL &= ",tb1.J434502 as tb1_J434502"
        strSQL &= ",tb1.J434503 as tb1_J434503"
        strSQL &= ",tb1.J434504 as tb1_J434504"
        strSQL &= ",tb1.J434505 as tb1_J434505"
        strSQL &= ",tb1.J434506 as tb1_J434506"
        strSQL &= ",tb1.J434507 as tb1_J434507"
        strSQL &= ",tb1.J464101 as tb1_J464101"
        strSQL &= ",tb1.J464102 as tb1_J464102"
        strSQL &= ",tb1.J464103 as tb1_J464103"
        strSQL &= ",tb1.J464104 as tb1_J464104"
        strSQL &= ",tb1.J464105 as tb1_J464105"
        strSQL &= ",tb1.J464106 as tb1_J464106"
        strSQL &= ",tb1.J464107 as tb1_J464107"
        strSQL &= ",tb1.J464501 as tb1_J464501"
        strSQL &= ",tb1.J464502 as tb1_J464502"
        strSQL &= ",tb1.J464503 as tb1_J464503"
        strSQL &= ",tb1.J464504 as tb1_J464504"
        strSQL &= ",tb1.J464505 as tb1_J464505"
        strSQL &= ",tb1.J464506 as tb1_J464506"
        strSQL &= ",tb1.J464507 as tb1_J464507"
        ' tb2.DIV is the work row's DIV, distinct from tb1.DIV, which the WHERE clause pins at 6.
        ' Only tb2.DIV decides which column suffix is written.
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.J0001 as tb2_J0001"
        strSQL &= ",tb2.J0002 as tb2_J0002"
        strSQL &= ",tb2.J0003 as tb2_J0003"
        strSQL &= ",tb2.J0004 as tb2_J0004"
        strSQL &= ",tb2.J0040 as tb2_J0040"
        ' J060112更41 fills JISY07WK.J0041 from the KBN '7414' lookups of JISY08KF741 for a row's
        ' DIV and DIV+18.
        strSQL &= ",tb2.J0041 as tb2_J0041"
        ' J0044 holds JISY08F41.J0017 as copied by J060112更41, and it becomes the coefficient in
        ' the loop.
        strSQL &= ",tb2.J0044 as tb2_J0044"
        ' J0341 comes from the KBN '7415' lookups in J060112更41.
        strSQL &= ",tb2.J0341 as tb2_J0341"
        ' J0641 comes from the KBN '7416' lookups in J060112更41.
        strSQL &= ",tb2.J0641 as tb2_J0641"
        strSQL &= " from JISY07012 as tb1"
        ' One JISY07012 row joins every JISY07WK row with the same NENDO, TCD and HCD. The loop
        ' can therefore issue several UPDATEs for the same PKSEQ, each touching only the columns
        ' of its own tb2.DIV.
        strSQL &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The insurer selection repeats the one in J060112更42, so with the same gikbn1 the rows
        ' cleared there are the rows refilled here. The NENDO, TCD and HCD equalities repeat the
        ' ON clause. J060112更41 writes work rows with DIV 01 to 18, and tb2.DIV <= 7 keeps only
        ' DIV 1 to 7, so work rows with DIV 8 to 18 never reach this table.
        strSQL &=
            "  where tb1.NENDO =  '" & FiscalYear & "'" & _
            "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD" & _
            "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
            " and  tb1.NENDO = tb2.NENDO" & _
            "  and  tb1.TCD = tb2.TCD" & _
            "  and  tb1.HCD = tb2.HCD" & _
            "  and  tb1.DIV = 06 and tb2.DIV <= 7"

        ' As in J060112更42, no transaction is opened here, so a failure leaves earlier UPDATEs in
        ' place and skips the remaining rows.
        Try

            dataReader = CType(_database.ExecuteSql2(strSQL), OdbcDataReader)

            ' With no joined rows nothing is written, and the DIV 6 rows keep the cleared values
            ' from J060112更42.
            If dataReader.HasRows Then
                ' Each joined row pairs one DIV 6 row with one work row, so a DIV 6 row with work
                ' rows for DIV 1, 3 and 5 is visited three times.
                Do While dataReader.Read()

                    ' A NULL in J0041, J0341, J0641 or J0044 fails the Decimal conversion. The
                    ' loop stops there, and the error is rethrown under this method's name.
                    Dim num As Decimal = dataReader("tb2_J0041")
                    ' The coefficient is rounded once, and that value is used for J4044 and for
                    ' all three products.
                    Dim coe As Decimal = _common.Round(dataReader("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    ' J0341 goes through the same implicit Decimal conversion as J0041 and feeds
                    ' the J4341 and J4345 columns.
                    Dim num1 As Decimal = dataReader("tb2_J0341")
                    ' J0641 feeds the J4641 and J4645 columns in the same way.
                    Dim num4 As Decimal = dataReader("tb2_J0641")

                    ' Each UPDATE sets one suffix group. With work rows for DIV 1 and DIV 3, the
                    ' same PKSEQ gets two UPDATEs, one for the 01 columns and one for the 03
                    ' columns.
                    sqlstr = "UPDATE JISY07012 SET "

                    ' The key and check columns are written back with the values just read, as in
                    ' J060112更42, so repeated UPDATEs for one PKSEQ leave them unchanged.
                    sqlstr += " NENDO =  '" & QuoteText(dataReader("tb1_NENDO")) & "'"
                    sqlstr += ",TCD =  " & dataReader("tb1_TCD")
                    sqlstr += ",HCD =  " & dataReader("tb1_HCD")
                    sqlstr += ",DIV =  " & dataReader("tb1_DIV")
                    sqlstr += ",CHKKEY =  '" & QuoteText(dataReader("tb1_CHKKEY")) & "'"

                    ' tb2.DIV is converted to Integer so that it can be formatted with "d2".
                    Dim dvv As Integer = dataReader("tb2_DIV")

                    ' The two-digit DIV picks the target columns. For example, DIV 3 gives "03",
                    ' so J0001 goes to J400103. The tb2.DIV <= 7 filter caps the suffix at 07, the
                    ' highest column in the table's set.
                    sqlstr += ",J4001" + dvv.ToString("d2") + "='" & QuoteText(dataReader("tb2_J0001")) & "'"
                    ' J0002 to J0004 follow the same pattern as J0001, each quoted as text and
                    ' placed under the work row's suffix.
                    sqlstr += ",J4002" + dvv.ToString("d2") + "='" & QuoteText(dataReader("tb2_J0002")) & "'"
                    sqlstr += ",J4003" + dvv.ToString("d2") + "='" & QuoteText(dataReader("tb2_J0003")) & "'"
                    sqlstr += ",J4004" + dvv.ToString("d2") + "='" & QuoteText(dataReader("tb2_J0004")) & "'"
                    ' J4040 receives J0040, which is text taken from JISY08F41.J0010, so it is
                    ' quoted like the other items.
                    sqlstr += ",J4040" + dvv.ToString("d2") + "='" & QuoteText(dataReader("tb2_J0040")) & "'"
                    ' Decimals are concatenated through their default string conversion, so the
                    ' SQL parses only when that conversion uses '.' as the decimal point.
                    sqlstr += ",J4041" + dvv.ToString("d2") + "=" & num
                    sqlstr += ",J4044" + dvv.ToString("d2") + "=" & coe
                    ' The stored product uses the same rounded coefficient as J4044, so the two
                    ' stay consistent. For example, num 1000 × coe 0.1234 = 123.4 before rounding
                    ' to 0 places.
                    sqlstr += ",J4045" + dvv.ToString("d2") + "=" & _common.Round(num * coe, 0, enmRoundType.ROUND_DOWN)
                    ' J4341 and J4345 mirror the J4041 and J4045 pair with the J0341 amount. For
                    ' example, num1 200 and coe 0.5 give 100 before rounding.
                    sqlstr += ",J4341" + dvv.ToString("d2") + "=" & num1
                    sqlstr += ",J4345" + dvv.ToString("d2") + "=" & _common.Round(num1 * coe, 0, enmRoundType.ROUND_DOWN)
                    ' J4641 and J4645 follow the same pattern with the J0641 amount and the same
                    ' coe.
                    sqlstr += ",J4641" + dvv.ToString("d2") + "=" & num4
                    sqlstr += ",J4645" + dvv.ToString("d2") + "=" & _common.Round(num4 * coe, 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ comes from tb1, so every UPDATE lands on the DIV 6 row, even though
                    ' its values come from a work row with a different DIV.
                    sqlstr += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    ' If two work rows share a DIV for the same NENDO, TCD and HCD, both write the
                    ' same columns. The query has no ORDER BY, so the last row read decides the
                    ' stored values.
                    _database.ExecuteSql(sqlstr)

                Loop
            End If
            ' As in J060112更42, a normal return is always True, including when the join finds no
            ' rows.
            success = True

        Catch ex As Exception

            ' The wrapping matches J060112更42, so the message prefix shows which of the two steps
            ' failed.
            Throw New Exception("J060112更43 " + ex.Message, ex)

        Finally

            ' The reader is disposed whether the loop finished or an UPDATE threw.
            If dataReader IsNot Nothing Then dataReader.Dispose()

        End Try

        ' success is read only after the Finally block has run, so the reader is already disposed.
        Return success

    End Function
#End Region

End Class
