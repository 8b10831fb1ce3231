' Two update steps for table JISY07012 act on the rows that match the class's FiscalYear,
' PrefectureNumber and InsurerNumber (or the insurer master's selection flag) and have DIV 5.
' J060121更32 blanks every J3xxxxx column of those rows. J060121更33 joins the same rows to the work
' table JISY07WK and writes each work row's values into the column group whose last two digits
' equal that work row's DIV. Calling 32 before 33 therefore leaves filled only the slots that have
' a work row. Both methods read through _database.ExecuteSql2, issue one UPDATE per row through
' _database.ExecuteSql, and rethrow any failure prefixed with the method name.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
#Region " クラス変数"
#End Region

#Region " J06012 一次更新（様式32）"
    ''' <summary>
    ''' J06012 一次更新（様式32）
    ''' </summary>
    ''' <param name="gikbn1">0：指定保険者のみ　1：選択された保険者すべて</param>
    ''' <returns>boolean</returns>
    Public Function J060121更32(ByVal gikbn1 As Integer) As Boolean
        ' Set to Nothing before the Try so that the Finally block can tell whether a reader was
        ' ever opened, for example when ExecuteSql2 itself throws.
        Dim dr As OdbcDataReader = Nothing
        ' The normal path ends with Return True and every failure is rethrown, so a caller sees
        ' either True or an exception.
        J060121更32 = False
        ' Column names follow J3 + a four-digit item + a two-digit slot 01 to 07, for example
        ' J300101 to J300107. Of the selected columns, the loop reads back only PKSEQ, NENDO, TCD,
        ' HCD, DIV and CHKKEY.
        Dim sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J300101 as tb1_J300101"
        sql &= ",tb1.J300102 as tb1_J300102"
        sql &= ",tb1.J300103 as tb1_J300103"
        sql &= ",tb1.J300104 as tb1_J300104"
        sql &= ",tb1.J300105 as tb1_J300105"
        sql &= ",tb1.J300106 as tb1_J300106"
        sql &= ",tb1.J300107 as tb1_J300107"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"
        sql &= ",tb1.J334101 as tb1_J334101"
        sql &= ",tb1.J334102 as tb1_J334102"
        sql &= ",tb1.J334103 as tb1_J334103"
        sql &= ",tb1.J334104 as tb1_J334104"
        sql &= ",tb1.J334105 as tb1_J334105"
        sql &= ",tb1.J334106 as tb1_J334106"
        sql &= ",tb1.J334107 as tb1_J334107"
        sql &= ",tb1.J334501 as tb1_J334501"
        sql &= ",tb1.J334502 as tb1_J334502"
        sql &= ",tb1.J334503 as tb1_J334503"
        sql &= ",tb1.J334504 as tb1_J334504"
        sql &= ",tb1.J334505 as tb1_J334505"
        sql &= ",tb1.J334506 as tb1_J334506"
        sql &= ",tb1.J334507 as tb1_J334507"
        sql &= ",tb1.J364101 as tb1_J364101"
        sql &= ",tb1.J364102 as tb1_J364102"
        sql &= ",tb1.J364103 as tb1_J364103"
        sql &= ",tb1.J364104 as tb1_J364104"
        sql &= ",tb1.J364105 as tb1_J364105"
        sql &= ",tb1.J364106 as tb1_J364106"
        sql &= ",tb1.J364107 as tb1_J364107"
        sql &= ",tb1.J364501 as tb1_J364501"
        sql &= ",tb1.J364502 as tb1_J364502"
        sql &= ",tb1.J364503 as tb1_J364503"
        sql &= ",tb1.J364504 as tb1_J364504"
        sql &= ",tb1.J364505 as tb1_J364505"
        sql &= ",tb1.J364506 as tb1_J364506"
        sql &= ",tb1.J364507 as tb1_J364507"
        sql &= " from JISY07012 as tb1"
        ' gikbn1 is spliced in as a literal, so the OR reduces on the server. With 0 the clause
        ' becomes "(tb1.HCD = InsurerNumber and 0 = 0) or (... and 0= 1)", which keeps only the
        ' given insurer. With 1 it keeps every insurer whose 保険者マスタ.SEL is 1 for the same TCD and
        ' HCD. Any other value satisfies neither side, so no row is updated and the method still
        ' returns True. DIV = 05 is an unquoted number and compares as 5.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " &
               " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " &
               " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " &
               "or ( (select SEL from 保険者マスタ " &
               "where  TCD = tb1.TCD " &
               " and  HCD = tb1.HCD) " &
               " = 1  and   " & gikbn1.ToString() & "= 1)) " &
               " and  tb1.DIV = 05 "
        Try
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports True.
            If dr.HasRows Then
                While dr.Read = True
                    ' The key columns are written back with the values just read, so in effect the
                    ' only columns that change are the J3 item columns. The row is identified
                    ' solely by PKSEQ.
                    Dim sqlstr As String = "UPDATE JISY07012 SET "
                    ' NENDO and CHKKEY are text and go through SqlText inside quotes. TCD, HCD and
                    ' DIV are inserted unquoted as numbers.
                    sqlstr += " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    sqlstr += ",TCD =  " & dr("tb1_TCD")
                    sqlstr += ",HCD =  " & dr("tb1_HCD")
                    sqlstr += ",DIV =  " & dr("tb1_DIV")
                    sqlstr += ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"
                    ' Items 0001 to 0004 and 0040 are text columns and are blanked to an empty
                    ' string for all seven slots.
                    sqlstr += ",J300101 =  ''"
                    sqlstr += ",J300102 =  ''"
                    sqlstr += ",J300103 =  ''"
                    sqlstr += ",J300104 =  ''"
                    sqlstr += ",J300105 =  ''"
                    sqlstr += ",J300106 =  ''"
                    sqlstr += ",J300107 =  ''"
                    sqlstr += ",J300201 =  ''"
                    sqlstr += ",J300202 =  ''"
                    sqlstr += ",J300203 =  ''"
                    sqlstr += ",J300204 =  ''"
                    sqlstr += ",J300205 =  ''"
                    sqlstr += ",J300206 =  ''"
                    sqlstr += ",J300207 =  ''"
                    sqlstr += ",J300301 =  ''"
                    sqlstr += ",J300302 =  ''"
                    sqlstr += ",J300303 =  ''"
                    sqlstr += ",J300304 =  ''"
                    sqlstr += ",J300305 =  ''"
                    sqlstr += ",J300306 =  ''"
                    sqlstr += ",J300307 =  ''"
                    sqlstr += ",J300401 =  ''"
                    sqlstr += ",J300402 =  ''"
                    sqlstr += ",J300403 =  ''"
                    sqlstr += ",J300404 =  ''"
                    sqlstr += ",J300405 =  ''"
                    sqlstr += ",J300406 =  ''"
                    sqlstr += ",J300407 =  ''"
                    sqlstr += ",J304001 =  ''"
                    sqlstr += ",J304002 =  ''"
                    sqlstr += ",J304003 =  ''"
                    sqlstr += ",J304004 =  ''"
                    sqlstr += ",J304005 =  ''"
                    sqlstr += ",J304006 =  ''"
                    sqlstr += ",J304007 =  ''"
                    ' The remaining items (0041, 0044, 0045, 3341, 3345, 3641, 3645) are numeric
                    ' and are reset to 0 for all seven slots. The integer 0 is concatenated as the
                    ' text "0".
                    sqlstr += ",J304101 =  " & 0
                    sqlstr += ",J304102 =  " & 0
                    sqlstr += ",J304103 =  " & 0
                    sqlstr += ",J304104 =  " & 0
                    sqlstr += ",J304105 =  " & 0
                    sqlstr += ",J304106 =  " & 0
                    sqlstr += ",J304107 =  " & 0
                    sqlstr += ",J304401 =  " & 0
                    sqlstr += ",J304402 =  " & 0
                    sqlstr += ",J304403 =  " & 0
                    sqlstr += ",J304404 =  " & 0
                    sqlstr += ",J304405 =  " & 0
                    sqlstr += ",J304406 =  " & 0
                    sqlstr += ",J304407 =  " & 0
                    sqlstr += ",J304501 =  " & 0
                    sqlstr += ",J304502 =  " & 0
                    sqlstr += ",J304503 =  " & 0
                    sqlstr += ",J304504 =  " & 0
                    sqlstr += ",J304505 =  " & 0
                    sqlstr += ",J304506 =  " & 0
                    sqlstr += ",J304507 =  " & 0
                    sqlstr += ",J334101 =  " & 0
                    sqlstr += ",J334102 =  " & 0
                    sqlstr += ",J334103 =  " & 0
                    sqlstr += ",J334104 =  " & 0
                    sqlstr += ",J334105 =  " & 0
                    sqlstr += ",J334106 =  " & 0
                    sqlstr += ",J334107 =  " & 0
                    sqlstr += ",J334501 =  " & 0
                    sqlstr += ",J334502 =  " & 0
                    sqlstr += ",J334503 =  " & 0
                    sqlstr += ",J334504 =  " & 0
                    sqlstr += ",J334505 =  " & 0
                    sqlstr += ",J334506 =  " & 0
                    sqlstr += ",J334507 =  " & 0
                    sqlstr += ",J364101 =  " & 0
                    sqlstr += ",J364102 =  " & 0
                    sqlstr += ",J364103 =  " & 0
                    sqlstr += ",J364104 =  " & 0
                    sqlstr += ",J364105 =  " & 0
                    sqlstr += ",J364106 =  " & 0
                    sqlstr += ",J364107 =  " & 0
                    sqlstr += ",J364501 =  " & 0
                    sqlstr += ",J364502 =  " & 0
                    sqlstr += ",J364503 =  " & 0
                    sqlstr += ",J364504 =  " & 0
                    sqlstr += ",J364505 =  " & 0
                    sqlstr += ",J364506 =  " & 0
                    sqlstr += ",J364507 =  " & 0
                    ' The trailing semicolon ends the single UPDATE statement sent for this row.
                    sqlstr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Runs once per row read, while the reader is still positioned on that row.
                    _database.ExecuteSql(sqlstr)
                End While
            End If
            ' Reached after every row has been updated, or at once when there were none.
            Return True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so the failing step can still be traced.
            Throw New Exception("J060121更32 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It stays Nothing only if the
            ' query call itself failed.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
#End Region

#Region " J06012 一次更新（様式33）"
    ''' <summary>
    ''' J06012 一次更新（様式33）
    ''' </summary>
    ''' <param name="gikbn1">0：指定保険者のみ　1：選択された保険者すべて</param>
    ''' <returns>boolean</returns>
    Public Function J060121更33(ByVal gikbn1 As Integer) As Boolean
        ' Same reader-lifetime pattern as J060121更32, so that the Finally block can dispose it
        ' safely.
        Dim dr As OdbcDataReader = Nothing
        ' As in J060121更32, callers receive True or an exception.
        J060121更33 = False
        Dim sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J300101 as tb1_J300101"
        sql &= ",tb1.J300102 as tb1_J300102"
        sql &= ",tb1.J300103 as tb1_J300103"
        sql &= ",tb1.J300104 as tb1_J300104"
        sql &= ",tb1.J300105 as tb1_J300105"
        sql &= ",tb1.J300106 as tb1_J300106"
        sql &= ",tb1.J300107 as tb1_J300107"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"
        sql &= ",tb1.J334101 as tb1_J334101"
        sql &= ",tb1.J334102 as tb1_J334102"
        sql &= ",tb1.J334103 as tb1_J334103"
        sql &= ",tb1.J334104 as tb1_J334104"
        sql &= ",tb1.J334105 as tb1_J334105"
        sql &= ",tb1.J334106 as tb1_J334106"
        sql &= ",tb1.J334107 as tb1_J334107"
        sql &= ",tb1.J334501 as tb1_J334501"
        sql &= ",tb1.J334502 as tb1_J334502"
        sql &= ",tb1.J334503 as tb1_J334503"
        sql &= ",tb1.J334504 as tb1_J334504"
        sql &= ",tb1.J334505 as tb1_J334505"
        sql &= ",tb1.J334506 as tb1_J334506"
        sql &= ",tb1.J334507 as tb1_J334507"
        sql &= ",tb1.J364101 as tb1_J364101"
        sql &= ",tb1.J364102 as tb1_J364102"
        sql &= ",tb1.J364103 as tb1_J364103"
        sql &= ",tb1.J364104 as tb1_J364104"
        sql &= ",tb1.J364105 as tb1_J364105"
        sql &= ",tb1.J364106 as tb1_J364106"
        sql &= ",tb1.J364107 as tb1_J364107"
        sql &= ",tb1.J364501 as tb1_J364501"
        sql &= ",tb1.J364502 as tb1_J364502"
        sql &= ",tb1.J364503 as tb1_J364503"
        sql &= ",tb1.J364504 as tb1_J364504"
        sql &= ",tb1.J364505 as tb1_J364505"
        sql &= ",tb1.J364506 as tb1_J364506"
        sql &= ",tb1.J364507 as tb1_J364507"
        ' Work-table values copied into the slot columns. tb2.DIV selects the slot, and J0041,
        ' J0341 and J0641 are the three bases multiplied by the rate J0044.
        sql &= ",tb2.DIV as tb2_DIV"
        sql &= ",tb2.J0001 as tb2_J0001"
        sql &= ",tb2.J0002 as tb2_J0002"
        sql &= ",tb2.J0003 as tb2_J0003"
        sql &= ",tb2.J0004 as tb2_J0004"
        sql &= ",tb2.J0040 as tb2_J0040"
        sql &= ",tb2.J0041 as tb2_J0041"
        sql &= ",tb2.J0044 as tb2_J0044"
        sql &= ",tb2.J0341 as tb2_J0341"
        sql &= ",tb2.J0641 as tb2_J0641"
        sql &= " from JISY07012 as tb1"
        ' Inner join on year, prefecture and insurer. A JISY07012 row with no work row is left
        ' untouched. A row with several work rows of different DIV appears once per work row, and
        ' each pairing fills a different slot of the same PKSEQ.
        sql &= " inner join JISY07WK as tb2 on tb1.NENDO = " & " tb2.NENDO and tb1.TCD = " & " tb2.TCD and tb1.HCD = " & " tb2.HCD"
        ' The row filter matches J060121更32, including the same gikbn1 behaviour, so both methods
        ' act on the same rows. The added tb2.DIV <= 7 caps the slot suffix at 07, the highest
        ' slot column that exists.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " &
               " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " &
               " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " &
               "or ( (select SEL from 保険者マスタ " &
               "where  TCD = tb1.TCD " &
               " and  HCD = tb1.HCD) " &
               " = 1  and   " & gikbn1.ToString() & "= 1)) " &
               "and  tb1.NENDO = tb2.NENDO " &
               " and  tb1.TCD = tb2.TCD " &
               " and  tb1.HCD = tb2.HCD " &
               " and  tb1.DIV = 05" &
               " and tb2.DIV <= 7"
        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                While dr.Read = True
                    ' Decimal keeps the rate and its products exact before the explicit rounding
                    ' below.
                    Dim t041 As Decimal
                    Dim t044 As Decimal
                    Dim t341 As Decimal
                    Dim t641 As Decimal
                    ' With Option Strict Off the database values convert implicitly. A DBNull in
                    ' any of these columns makes the conversion throw, which ends up in the Catch.
                    t041 = dr("tb2_J0041")
                    ' The rate is rounded to 4 decimal places by _common.Round in ROUND_OFF mode,
                    ' once per row. The same rounded value is stored in J3044xx and used as the
                    ' multiplier for all three products, so stored products always agree with the
                    ' stored rate.
                    t044 = _common.Round(CDec(dr("tb2_J0044")), 4, enmRoundType.ROUND_OFF)
                    t341 = dr("tb2_J0341")
                    t641 = dr("tb2_J0641")
                    ' As in J060121更32, the key columns are rewritten with their own values and
                    ' only the slot columns actually change.
                    Dim sqlstr As String = "UPDATE JISY07012 SET "
                    sqlstr += " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    sqlstr += ",TCD =  " & dr("tb1_TCD")
                    sqlstr += ",HCD =  " & dr("tb1_HCD")
                    sqlstr += ",DIV =  " & dr("tb1_DIV")
                    sqlstr += ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"
                    ' The slot number comes from the work row. "d2" pads it to two digits, so DIV
                    ' 3 gives "03", and J3041 & "03" names column J304103.
                    Dim div As Integer = dr("tb2_DIV")
                    ' Text items are quoted and passed through SqlText, the same way the key text
                    ' columns are handled.
                    sqlstr += ",J3001" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0001")) & "'"
                    sqlstr += ",J3002" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0002")) & "'"
                    sqlstr += ",J3003" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0003")) & "'"
                    sqlstr += ",J3004" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0004")) & "'"
                    sqlstr += ",J3040" & div.ToString("d2") & "='" & SqlText(dr("tb2_J0040")) & "'"
                    ' The base is stored as read, without rounding.
                    sqlstr += ",J3041" & div.ToString("d2") & "=" & t041
                    sqlstr += ",J3044" & div.ToString("d2") & "=" & t044
                    ' The product is base times rounded rate, then rounded to 0 places in
                    ' ROUND_DOWN mode. For example, t041 = 2000 and t044 = 0.1235 give 247.0000,
                    ' which is stored as 247. If the base were 2001, the exact product 247.1235
                    ' would be reduced by ROUND_DOWN to a whole number.
                    sqlstr += ",J3045" & div.ToString("d2") & "=" & _common.Round(t041 * t044, 0, enmRoundType.ROUND_DOWN)
                    sqlstr += ",J3341" & div.ToString("d2") & "=" & t341
                    ' Same calculation as J3045, applied to the second base J0341.
                    sqlstr += ",J3345" & div.ToString("d2") & "=" & _common.Round(t341 * t044, 0, enmRoundType.ROUND_DOWN)
                    sqlstr += ",J3641" & div.ToString("d2") & "=" & t641
                    ' Same calculation applied to the third base J0641. Only the slot named by
                    ' this work row's DIV is written; the other six slots keep whatever they held
                    ' before.
                    sqlstr += ",J3645" & div.ToString("d2") & "=" & _common.Round(t641 * t044, 0, enmRoundType.ROUND_DOWN)
                    ' Each UPDATE targets exactly one JISY07012 row by PKSEQ.
                    sqlstr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlstr)
                End While
            End If
            ' Reached after every joined row is written. With no joined rows the result is still
            ' True.
            Return True
        Catch ex As Exception
            ' The message is prefixed with this method's name so that its failures can be told
            ' apart from J060121更32's.
            Throw New Exception("J060121更33 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
#End Region

End Class
