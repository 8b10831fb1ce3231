' Clears and then refills the seven-slot J3xxx column groups of JISY07012 rows whose DIV is 6, one
' row at a time by PKSEQ, for the current fiscal year and prefecture. J060112更32 selects the
' matching rows and rewrites every slot column in its select list (suffixes 01 to 07) to an empty
' string or zero, keeping the key columns as read. J060112更33 joins the same rows to JISY07WK on
' NENDO, TCD and HCD. It copies each work row's values into the slot named by that row's DIV, and
' derives the J3045, J3345 and J3645 amounts from the rounded J0044 factor. Both methods build the
' same row filter from FiscalYear, PrefectureNumber, InsurerNumber and gikbn1, and both rethrow
' any failure wrapped in an exception prefixed with the method name.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Resets every slot column of the selected DIV 6 rows. It returns True once all rows are
    ''' processed; any failure is rethrown, so False never reaches the caller.
    ''' </summary>
    Public Function J060112更32(ByVal gikbn1 As Integer) As Boolean
        ' ﾃﾞｰﾀﾘｰﾀﾞｰ宣言 
        Dim dRead As OdbcDataReader = Nothing
        ' 戻り値 
        Dim blnRtn As Boolean = False
        ' SQL・1 
        Dim strSQL As String = "select "
        ' 主キー 
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        ' 年度 
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        ' 月 
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        ' 都道府県 
        strSQL &= ",tb1.TCD as tb1_TCD"
        ' 保険者 
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' Slot columns come in groups of seven with suffixes 01 to 07, one suffix per DIV value
        ' that J060112更33 fills in from JISY07WK.
        strSQL &= ",tb1.J300101 as tb1_J300101"
        strSQL &= ",tb1.J300102 as tb1_J300102"
        strSQL &= ",tb1.J300103 as tb1_J300103"
        strSQL &= ",tb1.J300104 as tb1_J300104"
        strSQL &= ",tb1.J300105 as tb1_J300105"
        strSQL &= ",tb1.J300106 as tb1_J300106"
        strSQL &= ",tb1.J300107 as tb1_J300107"
        strSQL &= ",tb1.J300201 as tb1_J300201"
        strSQL &= ",tb1.J300202 as tb1_J300202"
        strSQL &= ",tb1.J300203 as tb1_J300203"
        strSQL &= ",tb1.J300204 as tb1_J300204"
        strSQL &= ",tb1.J300205 as tb1_J300205"
        strSQL &= ",tb1.J300206 as tb1_J300206"
        strSQL &= ",tb1.J300207 as tb1_J300207"
        strSQL &= ",tb1.J300301 as tb1_J300301"
        strSQL &= ",tb1.J300302 as tb1_J300302"
        strSQL &= ",tb1.J300303 as tb1_J300303"
        strSQL &= ",tb1.J300304 as tb1_J300304"
        strSQL &= ",tb1.J300305 as tb1_J300305"
        strSQL &= ",tb1.J300306 as tb1_J300306"
        strSQL &= ",tb1.J300307 as tb1_J300307"
        strSQL &= ",tb1.J300401 as tb1_J300401"
        strSQL &= ",tb1.J300402 as tb1_J300402"
        strSQL &= ",tb1.J300403 as tb1_J300403"
        strSQL &= ",tb1.J300404 as tb1_J300404"
        strSQL &= ",tb1.J300405 as tb1_J300405"
        strSQL &= ",tb1.J300406 as tb1_J300406"
        strSQL &= ",tb1.J300407 as tb1_J300407"
        strSQL &= ",tb1.J304001 as tb1_J304001"
        strSQL &= ",tb1.J304002 as tb1_J304002"
        strSQL &= ",tb1.J304003 as tb1_J304003"
        strSQL &= ",tb1.J304004 as tb1_J304004"
        strSQL &= ",tb1.J304005 as tb1_J304005"
        strSQL &= ",tb1.J304006 as tb1_J304006"
        strSQL &= ",tb1.J304007 as tb1_J304007"
        strSQL &= ",tb1.J304101 as tb1_J304101"
        strSQL &= ",tb1.J304102 as tb1_J304102"
        strSQL &= ",tb1.J304103 as tb1_J304103"
        strSQL &= ",tb1.J304104 as tb1_J304104"
        strSQL &= ",tb1.J304105 as tb1_J304105"
        strSQL &= ",tb1.J304106 as tb1_J304106"
        strSQL &= ",tb1.J304107 as tb1_J304107"
        strSQL &= ",tb1.J304401 as tb1_J304401"
        strSQL &= ",tb1.J304402 as tb1_J304402"
        strSQL &= ",tb1.J304403 as tb1_J304403"
        strSQL &= ",tb1.J304404 as tb1_J304404"
        strSQL &= ",tb1.J304405 as tb1_J304405"
        strSQL &= ",tb1.J304406 as tb1_J304406"
        strSQL &= ",tb1.J304407 as tb1_J304407"
        strSQL &= ",tb1.J304501 as tb1_J304501"
        strSQL &= ",tb1.J304502 as tb1_J304502"
        strSQL &= ",tb1.J304503 as tb1_J304503"
        strSQL &= ",tb1.J304504 as tb1_J304504"
        strSQL &= ",tb1.J304505 as tb1_J304505"
        strSQL &= ",tb1.J304506 as tb1_J304506"
        strSQL &= ",tb1.J304507 as tb1_J304507"
        strSQL &= ",tb1.J334101 as tb1_J334101"
        strSQL &= ",tb1.J334102 as tb1_J334102"
        strSQL &= ",tb1.J334103 as tb1_J334103"
        strSQL &= ",tb1.J334104 as tb1_J334104"
        strSQL &= ",tb1.J334105 as tb1_J334105"
        strSQL &= ",tb1.J334106 as tb1_J334106"
        strSQL &= ",tb1.J334107 as tb1_J334107"
        strSQL &= ",tb1.J334501 as tb1_J334501"
        strSQL &= ",tb1.J334502 as tb1_J334502"
        strSQL &= ",tb1.J334503 as tb1_J334503"
        strSQL &= ",tb1.J334504 as tb1_J334504"
        strSQL &= ",tb1.J334505 as tb1_J334505"
        strSQL &= ",tb1.J334506 as tb1_J334506"
        strSQL &= ",tb1.J334507 as tb1_J334507"
        strSQL &= ",tb1.J364101 as tb1_J364101"
        strSQL &= ",tb1.J364102 as tb1_J364102"
        strSQL &= ",tb1.J364103 as tb1_J364103"
        strSQL &= ",tb1.J364104 as tb1_J364104"
        strSQL &= ",tb1.J364105 as tb1_J364105"
        strSQL &= ",tb1.J364106 as tb1_J364106"
        strSQL &= ",tb1.J364107 as tb1_J364107"
        strSQL &= ",tb1.J364501 as tb1_J364501"
        strSQL &= ",tb1.J364502 as tb1_J364502"
        strSQL &= ",tb1.J364503 as tb1_J364503"
        strSQL &= ",tb1.J364504 as tb1_J364504"
        strSQL &= ",tb1.J364505 as tb1_J364505"
        strSQL &= ",tb1.J364506 as tb1_J364506"
        strSQL &= ",tb1.J364507 as tb1_J364507"
        strSQL &= " from JISY07012 as tb1"
        ' gikbn1 chooses the insurer scope. With 0 only HCD = InsurerNumber matches. With 1 every
        ' HCD of the prefecture matches whose 保険者マスタ row has SEL = 1. Any other value makes both
        ' branches false, so no row matches, nothing is updated and True is still returned. NENDO
        ' is compared as quoted text while TCD and HCD are compared as unquoted numbers.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" & " " & " and  tb1.DIV = 06 "
        Try
            ' The reader stays open while each row's UPDATE is sent through _database.ExecuteSql
            ' inside the loop, so rows are changed one by one as they are read.
            dRead = _database.ExecuteSql2(strSQL)
            If dRead.HasRows Then
                While dRead.Read
                    Dim uSql As String
                    uSql = "UPDATE JISY07012 SET "
                    ' The key columns are written back with the values just read, so the row keeps
                    ' its identity and only the slot columns change.
                    uSql &= " NENDO =  '" & SqlText(dRead("tb1_NENDO")) & "'"
                    uSql &= ",TCD =  " & dRead("tb1_TCD") & ""
                    uSql &= ",HCD =  " & dRead("tb1_HCD") & ""
                    uSql &= ",DIV =  " & dRead("tb1_DIV") & ""
                    uSql &= ",CHKKEY =  '" & SqlText(dRead("tb1_CHKKEY")) & "'"
                    ' The text slot columns J3001xx to J3004xx and J3040xx are blanked to an empty
                    ' string rather than NULL.
                    uSql &= ",J300101 =  ''"
                    uSql &= ",J300102 =  ''"
                    uSql &= ",J300103 =  ''"
                    uSql &= ",J300104 =  ''"
                    uSql &= ",J300105 =  ''"
                    uSql &= ",J300106 =  ''"
                    uSql &= ",J300107 =  ''"
                    uSql &= ",J300201 =  ''"
                    uSql &= ",J300202 =  ''"
                    uSql &= ",J300203 =  ''"
                    uSql &= ",J300204 =  ''"
                    uSql &= ",J300205 =  ''"
                    uSql &= ",J300206 =  ''"
                    uSql &= ",J300207 =  ''"
                    uSql &= ",J300301 =  ''"
                    uSql &= ",J300302 =  ''"
                    uSql &= ",J300303 =  ''"
                    uSql &= ",J300304 =  ''"
                    uSql &= ",J300305 =  ''"
                    uSql &= ",J300306 =  ''"
                    uSql &= ",J300307 =  ''"
                    uSql &= ",J300401 =  ''"
                    uSql &= ",J300402 =  ''"
                    uSql &= ",J300403 =  ''"
                    uSql &= ",J300404 =  ''"
                    uSql &= ",J300405 =  ''"
                    uSql &= ",J300406 =  ''"
                    uSql &= ",J300407 =  ''"
                    uSql &= ",J304001 =  ''"
                    uSql &= ",J304002 =  ''"
                    uSql &= ",J304003 =  ''"
                    uSql &= ",J304004 =  ''"
                    uSql &= ",J304005 =  ''"
                    uSql &= ",J304006 =  ''"
                    uSql &= ",J304007 =  ''"
                    ' The numeric slot columns J3041xx, J3044xx, J3045xx, J3341xx, J3345xx,
                    ' J3641xx and J3645xx are set to zero; concatenating the literal 0 puts the
                    ' text 0 into the statement.
                    uSql &= ",J304101 =  " & 0 & ""
                    uSql &= ",J304102 =  " & 0 & ""
                    uSql &= ",J304103 =  " & 0 & ""
                    uSql &= ",J304104 =  " & 0 & ""
                    uSql &= ",J304105 =  " & 0 & ""
                    uSql &= ",J304106 =  " & 0 & ""
                    uSql &= ",J304107 =  " & 0 & ""
                    uSql &= ",J304401 =  " & 0 & ""
                    uSql &= ",J304402 =  " & 0 & ""
                    uSql &= ",J304403 =  " & 0 & ""
                    uSql &= ",J304404 =  " & 0 & ""
                    uSql &= ",J304405 =  " & 0 & ""
                    uSql &= ",J304406 =  " & 0 & ""
                    uSql &= ",J304407 =  " & 0 & ""
                    uSql &= ",J304501 =  " & 0 & ""
                    uSql &= ",J304502 =  " & 0 & ""
                    uSql &= ",J304503 =  " & 0 & ""
                    uSql &= ",J304504 =  " & 0 & ""
                    uSql &= ",J304505 =  " & 0 & ""
                    uSql &= ",J304506 =  " & 0 & ""
                    uSql &= ",J304507 =  " & 0 & ""
                    uSql &= ",J334101 =  " & 0 & ""
                    uSql &= ",J334102 =  " & 0 & ""
                    uSql &= ",J334103 =  " & 0 & ""
                    uSql &= ",J334104 =  " & 0 & ""
                    uSql &= ",J334105 =  " & 0 & ""
                    uSql &= ",J334106 =  " & 0 & ""
                    uSql &= ",J334107 =  " & 0 & ""
                    uSql &= ",J334501 =  " & 0 & ""
                    uSql &= ",J334502 =  " & 0 & ""
                    uSql &= ",J334503 =  " & 0 & ""
                    uSql &= ",J334504 =  " & 0 & ""
                    uSql &= ",J334505 =  " & 0 & ""
                    uSql &= ",J334506 =  " & 0 & ""
                    uSql &= ",J334507 =  " & 0 & ""
                    uSql &= ",J364101 =  " & 0 & ""
                    uSql &= ",J364102 =  " & 0 & ""
                    uSql &= ",J364103 =  " & 0 & ""
                    uSql &= ",J364104 =  " & 0 & ""
                    uSql &= ",J364105 =  " & 0 & ""
                    uSql &= ",J364106 =  " & 0 & ""
                    uSql &= ",J364107 =  " & 0 & ""
                    uSql &= ",J364501 =  " & 0 & ""
                    uSql &= ",J364502 =  " & 0 & ""
                    uSql &= ",J364503 =  " & 0 & ""
                    uSql &= ",J364504 =  " & 0 & ""
                    uSql &= ",J364505 =  " & 0 & ""
                    uSql &= ",J364506 =  " & 0 & ""
                    uSql &= ",J364507 =  " & 0 & ""
                    ' PKSEQ of the row just read limits the UPDATE to that row.
                    uSql &= " where PKSEQ = " & dRead("tb1_PKSEQ") & ";"
                    ' SQLの実行 
                    _database.ExecuteSql(uSql)
                End While
            End If
            ' Reached only after every row's UPDATE has run; Exit Try passes through Finally
            ' before the return.
            blnRtn = True
            Exit Try
        Catch ex As Exception
            ' The method name is added to the message and the original exception is kept as the
            ' inner exception. Updates already executed before the failure are not undone here.
            Throw New Exception("J060112更32 " & ex.Message, ex)
        Finally
            ' Runs on both the success and failure paths, so the reader is released even when an
            ' UPDATE throws.
            If dRead IsNot Nothing Then dRead.Dispose()
        End Try
        Return blnRtn
    End Function

    ''' <summary>
    ''' Copies JISY07WK values into the DIV-numbered slot of each matching DIV 6 row of JISY07012.
    ''' It returns True when all joined rows are written and otherwise rethrows.
    ''' </summary>
    Public Function J060112更33(ByVal gikbn1 As Integer) As Boolean
        ' ﾃﾞｰﾀﾘｰﾀﾞｰ宣言 
        Dim dRead As OdbcDataReader = Nothing
        ' 戻り値 
        Dim blnRtn As Boolean = False
        ' SQL・1 
        Dim strSQL As String = "select "
        ' 主キー 
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        ' 年度 
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        ' 月 
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        ' 都道府県 
        strSQL &= ",tb1.TCD as tb1_TCD"
        ' 保険者 
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J300101 as tb1_J300101"
        strSQL &= ",tb1.J300102 as tb1_J300102"
        strSQL &= ",tb1.J300103 as tb1_J300103"
        strSQL &= ",tb1.J300104 as tb1_J300104"
        strSQL &= ",tb1.J300105 as tb1_J300105"
        strSQL &= ",tb1.J300106 as tb1_J300106"
        strSQL &= ",tb1.J300107 as tb1_J300107"
        strSQL &= ",tb1.J300201 as tb1_J300201"
        strSQL &= ",tb1.J300202 as tb1_J300202"
        strSQL &= ",tb1.J300203 as tb1_J300203"
        strSQL &= ",tb1.J300204 as tb1_J300204"
        strSQL &= ",tb1.J300205 as tb1_J300205"
        strSQL &= ",tb1.J300206 as tb1_J300206"
        strSQL &= ",tb1.J300207 as tb1_J300207"
        strSQL &= ",tb1.J300301 as tb1_J300301"
        strSQL &= ",tb1.J300302 as tb1_J300302"
        strSQL &= ",tb1.J300303 as tb1_J300303"
        strSQL &= ",tb1.J300304 as tb1_J300304"
        strSQL &= ",tb1.J300305 as tb1_J300305"
        strSQL &= ",tb1.J300306 as tb1_J300306"
        strSQL &= ",tb1.J300307 as tb1_J300307"
        strSQL &= ",tb1.J300401 as tb1_J300401"
        strSQL &= ",tb1.J300402 as tb1_J300402"
        strSQL &= ",tb1.J300403 as tb1_J300403"
        strSQL &= ",tb1.J300404 as tb1_J300404"
        strSQL &= ",tb1.J300405 as tb1_J300405"
        strSQL &= ",tb1.J300406 as tb1_J300406"
        strSQL &= ",tb1.J300407 as tb1_J300407"
        strSQL &= ",tb1.J304001 as tb1_J304001"
        strSQL &= ",tb1.J304002 as tb1_J304002"
        strSQL &= ",tb1.J304003 as tb1_J304003"
        strSQL &= ",tb1.J304004 as tb1_J304004"
        strSQL &= ",tb1.J304005 as tb1_J304005"
        strSQL &= ",tb1.J304006 as tb1_J304006"
        strSQL &= ",tb1.J304007 as tb1_J304007"
        strSQL &= ",tb1.J304101 as tb1_J304101"
        strSQL &= ",tb1.J304102 as tb1_J304102"
        strSQL &= ",tb1.J304103 as tb1_J304103"
        strSQL &= ",tb1.J304104 as tb1_J304104"
        strSQL &= ",tb1.J304105 as tb1_J304105"
        strSQL &= ",tb1.J304106 as tb1_J304106"
        strSQL &= ",tb1.J304107 as tb1_J304107"
        strSQL &= ",tb1.J304401 as tb1_J304401"
        strSQL &= ",tb1.J304402 as tb1_J304402"
        strSQL &= ",tb1.J304403 as tb1_J304403"
        strSQL &= ",tb1.J304404 as tb1_J304404"
        strSQL &= ",tb1.J304405 as tb1_J304405"
        strSQL &= ",tb1.J304406 as tb1_J304406"
        strSQL &= ",tb1.J304407 as tb1_J304407"
        strSQL &= ",tb1.J304501 as tb1_J304501"
        strSQL &= ",tb1.J304502 as tb1_J304502"
        strSQL &= ",tb1.J304503 as tb1_J304503"
        strSQL &= ",tb1.J304504 as tb1_J304504"
        strSQL &= ",tb1.J304505 as tb1_J304505"
        strSQL &= ",tb1.J304506 as tb1_J304506"
        strSQL &= ",tb1.J304507 as tb1_J304507"
        strSQL &= ",tb1.J334101 as tb1_J334101"
        strSQL &= ",tb1.J334102 as tb1_J334102"
        strSQL &= ",tb1.J334103 as tb1_J334103"
        strSQL &= ",tb1.J334104 as tb1_J334104"
        strSQL &= ",tb1.J334105 as tb1_J334105"
        strSQL &= ",tb1.J334106 as tb1_J334106"
        strSQL &= ",tb1.J334107 as tb1_J334107"
        strSQL &= ",tb1.J334501 as tb1_J334501"
        strSQL &= ",tb1.J334502 as tb1_J334502"
        strSQL &= ",tb1.J334503 as tb1_J334503"
        strSQL &= ",tb1.J334504 as tb1_J334504"
        strSQL &= ",tb1.J334505 as tb1_J334505"
        strSQL &= ",tb1.J334506 as tb1_J334506"
        strSQL &= ",tb1.J334507 as tb1_J334507"
        strSQL &= ",tb1.J364101 as tb1_J364101"
        strSQL &= ",tb1.J364102 as tb1_J364102"
        strSQL &= ",tb1.J364103 as tb1_J364103"
        strSQL &= ",tb1.J364104 as tb1_J364104"
        strSQL &= ",tb1.J364105 as tb1_J364105"
        strSQL &= ",tb1.J364106 as tb1_J364106"
        strSQL &= ",tb1.J364107 as tb1_J364107"
        strSQL &= ",tb1.J364501 as tb1_J364501"
        strSQL &= ",tb1.J364502 as tb1_J364502"
        strSQL &= ",tb1.J364503 as tb1_J364503"
        strSQL &= ",tb1.J364504 as tb1_J364504"
        strSQL &= ",tb1.J364505 as tb1_J364505"
        strSQL &= ",tb1.J364506 as tb1_J364506"
        strSQL &= ",tb1.J364507 as tb1_J364507"
        ' From the work table, DIV picks the target slot, J0001 to J0004 and J0040 are text,
        ' J0041, J0341 and J0641 are amounts, and J0044 is the factor applied to those amounts.
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.J0001 as tb2_J0001"
        strSQL &= ",tb2.J0002 as tb2_J0002"
        strSQL &= ",tb2.J0003 as tb2_J0003"
        strSQL &= ",tb2.J0004 as tb2_J0004"
        strSQL &= ",tb2.J0040 as tb2_J0040"
        strSQL &= ",tb2.J0041 as tb2_J0041"
        strSQL &= ",tb2.J0044 as tb2_J0044"
        strSQL &= ",tb2.J0341 as tb2_J0341"
        strSQL &= ",tb2.J0641 as tb2_J0641"
        strSQL &= " from JISY07012 as tb1"
        ' If JISY07WK holds several rows for one NENDO, TCD and HCD, the same JISY07012 row comes
        ' back once per work row, and each pass updates the same PKSEQ with a different slot.
        strSQL &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' This is the same insurer filter as J060112更32, plus tb2.DIV <= 7, which keeps the slot
        ' suffix no higher than 07.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" & " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb1.DIV = 06 and tb2.DIV <= 7"
        Try
            dRead = _database.ExecuteSql2(strSQL)
            If dRead.HasRows Then
                While dRead.Read
                    Dim WJ0041 As Decimal
                    ' The reader returns Object, and assigning it to Decimal converts it
                    ' implicitly. A NULL value cannot convert, and the resulting exception is
                    ' rewrapped by the Catch below.
                    WJ0041 = dRead("tb2_J0041")
                    Dim WJ0044 As Decimal
                    ' J0044 is rounded to 4 decimal places once, and that same value is both
                    ' stored in J3044xx and used as the multiplier, so the stored factor and the
                    ' derived amounts agree.
                    WJ0044 = _common.Round(dRead("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    Dim WJ0341 As Decimal
                    WJ0341 = dRead("tb2_J0341")
                    Dim WJ0641 As Decimal
                    WJ0641 = dRead("tb2_J0641")
                    Dim uSql As String
                    uSql = "UPDATE JISY07012 SET "
                    uSql &= " NENDO =  '" & SqlText(dRead("tb1_NENDO")) & "'"
                    uSql &= ",TCD =  " & dRead("tb1_TCD") & ""
                    uSql &= ",HCD =  " & dRead("tb1_HCD") & ""
                    uSql &= ",DIV =  " & dRead("tb1_DIV") & ""
                    uSql &= ",CHKKEY =  '" & SqlText(dRead("tb1_CHKKEY")) & "'"
                    Dim WDIV As Integer
                    ' WDIV is formatted with "d2" to build the column suffix. For example, DIV 3
                    ' becomes "03", so ",J3001" plus "03" targets column J300103.
                    WDIV = dRead("tb2_DIV")
                    ' Text values are passed through SqlText and wrapped in single quotes, while
                    ' the amount columns below are written unquoted.
                    uSql &= ",J3001" & WDIV.ToString("d2") & "='" & SqlText(dRead("tb2_J0001")) & "'"
                    uSql &= ",J3002" & WDIV.ToString("d2") & "='" & SqlText(dRead("tb2_J0002")) & "'"
                    uSql &= ",J3003" & WDIV.ToString("d2") & "='" & SqlText(dRead("tb2_J0003")) & "'"
                    uSql &= ",J3004" & WDIV.ToString("d2") & "='" & SqlText(dRead("tb2_J0004")) & "'"
                    uSql &= ",J3040" & WDIV.ToString("d2") & "='" & SqlText(dRead("tb2_J0040")) & "'"
                    uSql &= ",J3041" & WDIV.ToString("d2") & "=" & CStr(WJ0041)
                    uSql &= ",J3044" & WDIV.ToString("d2") & "=" & CStr(WJ0044)
                    ' Each derived amount is the work amount times the rounded factor, passed to
                    ' Round with 0 places and ROUND_DOWN. For example, J0041 = 2500 and factor
                    ' 0.1234 give 308.5 before rounding. J3345 uses J0341 and J3645 uses J0641 in
                    ' the same way.
                    uSql &= ",J3045" & WDIV.ToString("d2") & "=" & _common.Round(WJ0041 * WJ0044, 0, enmRoundType.ROUND_DOWN)
                    uSql &= ",J3341" & WDIV.ToString("d2") & "=" & CStr(WJ0341)
                    uSql &= ",J3345" & WDIV.ToString("d2") & "=" & _common.Round(WJ0341 * WJ0044, 0, enmRoundType.ROUND_DOWN)
                    uSql &= ",J3641" & WDIV.ToString("d2") & "=" & CStr(WJ0641)
                    uSql &= ",J3645" & WDIV.ToString("d2") & "=" & _common.Round(WJ0641 * WJ0044, 0, enmRoundType.ROUND_DOWN)
                    ' Only the keys and the columns of slot WDIV are set, so the other six slots
                    ' keep their current values, such as the blanks and zeros left by J060112更32.
                    uSql &= " where PKSEQ = " & dRead("tb1_PKSEQ") & ";"
                    ' SQLの実行 
                    _database.ExecuteSql(uSql)
                End While
            End If
            ' Reached only after every joined row has been written; Exit Try runs Finally before
            ' the return.
            blnRtn = True
            Exit Try
        Catch ex As Exception
            ' Prefixes the method name and keeps the cause as the inner exception. Rows already
            ' updated stay updated.
            Throw New Exception("J060112更33 " & ex.Message, ex)
        Finally
            ' Releases the reader on every exit path, including when a conversion or UPDATE fails
            ' mid-loop.
            If dRead IsNot Nothing Then dRead.Dispose()
        End Try
        Return blnRtn
    End Function

End Class
