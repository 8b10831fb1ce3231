' Recalculates the DIV 08 detail rows of JISY07012 for the current FiscalYear and
' PrefectureNumber, choosing one insurer or every insurer master row with SEL = 1 according to
' gikbn1. J060122更32 first empties every per-division column group (suffixes 01 to 07) on those
' rows, and J060122更33 then refills, for each matching JISY07WK row with DIV 7 or below, the group
' whose suffix is that row's DIV. Both methods read the candidate rows through one data reader and
' issue one UPDATE per row, keyed on PKSEQ. Running 更32 before 更33 leaves the group of a DIV with
' no JISY07WK row empty or zero instead of keeping earlier figures.
Option Explicit On
Imports System.Data.Odbc


Partial Public Class ClsKousinJ


    ''' <summary>
    ''' Clears the J30xx, J33xx and J36xx column groups on the selected DIV 08 rows, setting text
    ''' columns to an empty string and amount columns to 0, so that J060122更33 can write only the
    ''' divisions that have work-table rows.
    ''' </summary>
    Public Function J060122更32(gikbn1 As Integer) As Boolean
        Dim odrJ As OdbcDataReader = Nothing
        Dim sqlstr As String

        ' The function result starts as False, but every failure below is rethrown, so a caller
        ' sees either True or an exception.
        J060122更32 = False

        '----------------------------------------------------------
        ' 1. 明細データ再計算
        '----------------------------------------------------------
        '計算
        sqlstr = "select "
        sqlstr &= " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr &= ",tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.DIV as tb1_DIV"
        sqlstr &= ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr &= ",tb1.J300101 as tb1_J300101"
        sqlstr &= ",tb1.J300102 as tb1_J300102"
        sqlstr &= ",tb1.J300103 as tb1_J300103"
        sqlstr &= ",tb1.J300104 as tb1_J300104"
        sqlstr &= ",tb1.J300105 as tb1_J300105"
        sqlstr &= ",tb1.J300106 as tb1_J300106"
        sqlstr &= ",tb1.J300107 as tb1_J300107"
        sqlstr &= ",tb1.J300201 as tb1_J300201"
        sqlstr &= ",tb1.J300202 as tb1_J300202"
        sqlstr &= ",tb1.J300203 as tb1_J300203"
        sqlstr &= ",tb1.J300204 as tb1_J300204"
        sqlstr &= ",tb1.J300205 as tb1_J300205"
        sqlstr &= ",tb1.J300206 as tb1_J300206"
        sqlstr &= ",tb1.J300207 as tb1_J300207"
        sqlstr &= ",tb1.J300301 as tb1_J300301"
        sqlstr &= ",tb1.J300302 as tb1_J300302"
        sqlstr &= ",tb1.J300303 as tb1_J300303"
        sqlstr &= ",tb1.J300304 as tb1_J300304"
        sqlstr &= ",tb1.J300305 as tb1_J300305"
        sqlstr &= ",tb1.J300306 as tb1_J300306"
        sqlstr &= ",tb1.J300307 as tb1_J300307"
        sqlstr &= ",tb1.J300401 as tb1_J300401"
        sqlstr &= ",tb1.J300402 as tb1_J300402"
        sqlstr &= ",tb1.J300403 as tb1_J300403"
        sqlstr &= ",tb1.J300404 as tb1_J300404"
        sqlstr &= ",tb1.J300405 as tb1_J300405"
        sqlstr &= ",tb1.J300406 as tb1_J300406"
        sqlstr &= ",tb1.J300407 as tb1_J300407"

        sqlstr &= ",tb1.J304001 as tb1_J304001"
        sqlstr &= ",tb1.J304002 as tb1_J304002"
        sqlstr &= ",tb1.J304003 as tb1_J304003"
        sqlstr &= ",tb1.J304004 as tb1_J304004"
        sqlstr &= ",tb1.J304005 as tb1_J304005"
        sqlstr &= ",tb1.J304006 as tb1_J304006"
        sqlstr &= ",tb1.J304007 as tb1_J304007"

        sqlstr &= ",tb1.J304101 as tb1_J304101"
        sqlstr &= ",tb1.J304102 as tb1_J304102"
        sqlstr &= ",tb1.J304103 as tb1_J304103"
        sqlstr &= ",tb1.J304104 as tb1_J304104"
        sqlstr &= ",tb1.J304105 as tb1_J304105"
        sqlstr &= ",tb1.J304106 as tb1_J304106"
        sqlstr &= ",tb1.J304107 as tb1_J304107"
        sqlstr &= ",tb1.J304401 as tb1_J304401"
        sqlstr &= ",tb1.J304402 as tb1_J304402"
        sqlstr &= ",tb1.J304403 as tb1_J304403"
        sqlstr &= ",tb1.J304404 as tb1_J304404"
        sqlstr &= ",tb1.J304405 as tb1_J304405"
        sqlstr &= ",tb1.J304406 as tb1_J304406"
        sqlstr &= ",tb1.J304407 as tb1_J304407"
        sqlstr &= ",tb1.J304501 as tb1_J304501"
        sqlstr &= ",tb1.J304502 as tb1_J304502"
        sqlstr &= ",tb1.J304503 as tb1_J304503"
        sqlstr &= ",tb1.J304504 as tb1_J304504"
        sqlstr &= ",tb1.J304505 as tb1_J304505"
        sqlstr &= ",tb1.J304506 as tb1_J304506"
        sqlstr &= ",tb1.J304507 as tb1_J304507"
        sqlstr &= ",tb1.J334101 as tb1_J334101"
        sqlstr &= ",tb1.J334102 as tb1_J334102"
        sqlstr &= ",tb1.J334103 as tb1_J334103"
        sqlstr &= ",tb1.J334104 as tb1_J334104"
        sqlstr &= ",tb1.J334105 as tb1_J334105"
        sqlstr &= ",tb1.J334106 as tb1_J334106"
        sqlstr &= ",tb1.J334107 as tb1_J334107"
        sqlstr &= ",tb1.J334501 as tb1_J334501"
        sqlstr &= ",tb1.J334502 as tb1_J334502"
        sqlstr &= ",tb1.J334503 as tb1_J334503"
        sqlstr &= ",tb1.J334504 as tb1_J334504"
        sqlstr &= ",tb1.J334505 as tb1_J334505"
        sqlstr &= ",tb1.J334506 as tb1_J334506"
        sqlstr &= ",tb1.J334507 as tb1_J334507"
        sqlstr &= ",tb1.J364101 as tb1_J364101"
        sqlstr &= ",tb1.J364102 as tb1_J364102"
        sqlstr &= ",tb1.J364103 as tb1_J364103"
        sqlstr &= ",tb1.J364104 as tb1_J364104"
        sqlstr &= ",tb1.J364105 as tb1_J364105"
        sqlstr &= ",tb1.J364106 as tb1_J364106"
        sqlstr &= ",tb1.J364107 as tb1_J364107"
        sqlstr &= ",tb1.J364501 as tb1_J364501"
        sqlstr &= ",tb1.J364502 as tb1_J364502"
        sqlstr &= ",tb1.J364503 as tb1_J364503"
        sqlstr &= ",tb1.J364504 as tb1_J364504"
        sqlstr &= ",tb1.J364505 as tb1_J364505"
        sqlstr &= ",tb1.J364506 as tb1_J364506"
        sqlstr &= ",tb1.J364507 as tb1_J364507"

        sqlstr &= " from JISY07012 as tb1"

        sqlstr &= "  where "
        ' NENDO is compared as a quoted text literal, while TCD and the HCD below are compared as
        ' bare numbers built from the class's FiscalYear, PrefectureNumber and InsurerNumber
        ' values.
        sqlstr &= "tb1.NENDO =  '" & FiscalYear & "' "
        sqlstr &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is pasted into both branches as a literal, so the database sees "0 = 0" or "1 =
        ' 1": with gikbn1 = 0 only HCD = InsurerNumber matches, and with gikbn1 = 1 only rows
        ' whose insurer master entry has SEL = 1 match. Any other value selects no rows, and the
        ' method still returns True.
        sqlstr &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " _
               & "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "
        ' The literal 08 is read as the number 8, so only the DIV 8 rows are reset.
        sqlstr &= " and  tb1.DIV = 08 "

        Try
            odrJ = _database.ExecuteSql2(sqlstr)

            ' With no matching rows, no UPDATE is issued and the method goes straight to returning
            ' True.
            If odrJ.HasRows Then
                While odrJ.Read
                    sqlstr = "UPDATE JISY07012 SET "
                    ' The key columns are written back with the values just read, so only the J3
                    ' columns change. Concatenating with an empty string turns a null into an
                    ' empty string, and doubling each quote keeps the value a single SQL literal.
                    sqlstr &= " NENDO =  '" & Replace(odrJ("tb1_NENDO") & "", "'", "''") & "'"
                    sqlstr &= ",TCD =  " & odrJ("tb1_TCD")
                    sqlstr &= ",HCD =  " & odrJ("tb1_HCD")
                    sqlstr &= ",DIV =  " & odrJ("tb1_DIV")
                    sqlstr &= ",CHKKEY =  '" & Replace(odrJ("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' The last two digits of each column name are the division suffix 01 to 07
                    ' that J060122更33 builds from the work-table DIV. These text columns get an
                    ' empty string rather than NULL.
                    sqlstr &= ",J300101 =  ''"
                    sqlstr &= ",J300102 =  ''"
                    sqlstr &= ",J300103 =  ''"
                    sqlstr &= ",J300104 =  ''"
                    sqlstr &= ",J300105 =  ''"
                    sqlstr &= ",J300106 =  ''"
                    sqlstr &= ",J300107 =  ''"
                    sqlstr &= ",J300201 =  ''"
                    sqlstr &= ",J300202 =  ''"
                    sqlstr &= ",J300203 =  ''"
                    sqlstr &= ",J300204 =  ''"
                    sqlstr &= ",J300205 =  ''"
                    sqlstr &= ",J300206 =  ''"
                    sqlstr &= ",J300207 =  ''"
                    sqlstr &= ",J300301 =  ''"
                    sqlstr &= ",J300302 =  ''"
                    sqlstr &= ",J300303 =  ''"
                    sqlstr &= ",J300304 =  ''"
                    sqlstr &= ",J300305 =  ''"
                    sqlstr &= ",J300306 =  ''"
                    sqlstr &= ",J300307 =  ''"
                    sqlstr &= ",J300401 =  ''"
                    sqlstr &= ",J300402 =  ''"
                    sqlstr &= ",J300403 =  ''"
                    sqlstr &= ",J300404 =  ''"
                    sqlstr &= ",J300405 =  ''"
                    sqlstr &= ",J300406 =  ''"
                    sqlstr &= ",J300407 =  ''"

                    sqlstr &= ",J304001 =  ''"
                    sqlstr &= ",J304002 =  ''"
                    sqlstr &= ",J304003 =  ''"
                    sqlstr &= ",J304004 =  ''"
                    sqlstr &= ",J304005 =  ''"
                    sqlstr &= ",J304006 =  ''"
                    sqlstr &= ",J304007 =  ''"

                    ' The amount columns set to 0 here (J3041, J3044, J3045, J3341, J3345, J3641,
                    ' J3645 for suffixes 01 to 07) include every amount column that J060122更33
                    ' fills in.
                    sqlstr &= ",J304101 =  " & 0 '保険者負担額
                    sqlstr &= ",J304102 =  " & 0 '資格者負担額
                    sqlstr &= ",J304103 =  " & 0 '高額療養費支給見込額（高額介護合算療養費を含む）
                    sqlstr &= ",J304104 =  " & 0 '高額介護合算療養費支給見込額
                    sqlstr &= ",J304105 =  " & 0 '国保納付金
                    sqlstr &= ",J304106 =  " & 0 '後期高齢者支援金 
                    sqlstr &= ",J304107 =  " & 0 '前期高齢者納付金

                    sqlstr &= ",J304401 =  " & 0 '保険者負担額（減）【調整額】 
                    sqlstr &= ",J304402 =  " & 0 '保険者負担額（増）【調整額】 
                    sqlstr &= ",J304403 =  " & 0 '資格者負担額（減）【調整額】 
                    sqlstr &= ",J304404 =  " & 0 '資格者負担額（増）【調整額】 
                    sqlstr &= ",J304405 =  " & 0 '高額療養費支給見込額（減）【調整額】 
                    sqlstr &= ",J304406 =  " & 0 '高額療養費支給見込額（増）【調整額】 
                    sqlstr &= ",J304407 =  " & 0 '高額療養費支給見込額（増減なし）【調整額】 

                    sqlstr &= ",J304501 =  " & 0 '国保納付金（減）【調整額】 
                    sqlstr &= ",J304502 =  " & 0 '国保納付金（増）【調整額】 
                    sqlstr &= ",J304503 =  " & 0 '国保納付金（増減なし）【調整額】 
                    sqlstr &= ",J304504 =  " & 0 '後期高齢者支援金（減）【調整額】 
                    sqlstr &= ",J304505 =  " & 0 '後期高齢者支援金（増）【調整額】 
                    sqlstr &= ",J304506 =  " & 0 '後期高齢者支援金（増減なし）【調整額】 
                    sqlstr &= ",J304507 =  " & 0 '前期高齢者納付金（増減なし）【調整額】 

                    sqlstr &= ",J334101 =  " & 0 '保険者負担額
                    sqlstr &= ",J334102 =  " & 0 '資格者負担額
                    sqlstr &= ",J334103 =  " & 0 '高額療養費支給見込額（高額介護合算療養費を含む）
                    sqlstr &= ",J334104 =  " & 0 '高額介護合算療養費支給見込額
                    sqlstr &= ",J334105 =  " & 0 '国保納付金
                    sqlstr &= ",J334106 =  " & 0 '後期高齢者支援金 
                    sqlstr &= ",J334107 =  " & 0 '前期高齢者納付金

                    sqlstr &= ",J334501 =  " & 0 '保険者負担額（減）【調整額】 
                    sqlstr &= ",J334502 =  " & 0 '保険者負担額（増）【調整額】 
                    sqlstr &= ",J334503 =  " & 0 '資格者負担額（減）【調整額】 
                    sqlstr &= ",J334504 =  " & 0 '資格者負担額（増）【調整額】 
                    sqlstr &= ",J334505 =  " & 0 '高額療養費支給見込額（減）【調整額】 
                    sqlstr &= ",J334506 =  " & 0 '高額療養費支給見込額（増）【調整額】 
                    sqlstr &= ",J334507 =  " & 0 '高額療養費支給見込額（増減なし）【調整額】 

                    sqlstr &= ",J364101 =  " & 0 '保険者負担額
                    sqlstr &= ",J364102 =  " & 0 '資格者負担額
                    sqlstr &= ",J364103 =  " & 0 '高額療養費支給見込額（高額介護合算療養費を含む）
                    sqlstr &= ",J364104 =  " & 0 '高額介護合算療養費支給見込額
                    sqlstr &= ",J364105 =  " & 0 '国保納付金
                    sqlstr &= ",J364106 =  " & 0 '後期高齢者支援金 
                    sqlstr &= ",J364107 =  " & 0 '前期高齢者納付金

                    sqlstr &= ",J364501 =  " & 0 '保険者負担額（減）【調整額】 
                    sqlstr &= ",J364502 =  " & 0 '保険者負担額（増）【調整額】 
                    sqlstr &= ",J364503 =  " & 0 '資格者負担額（減）【調整額】 
                    sqlstr &= ",J364504 =  " & 0 '資格者負担額（増）【調整額】 
                    sqlstr &= ",J364505 =  " & 0 '高額療養費支給見込額（減）【調整額】 
                    sqlstr &= ",J364506 =  " & 0 '高額療養費支給見込額（増）【調整額】 
                    sqlstr &= ",J364507 =  " & 0 '高額療養費支給見込額（増減なし）【調整額】 


                    ' Each row gets its own UPDATE, addressed only by PKSEQ. The statement runs
                    ' while the reader from ExecuteSql2 is still open.
                    sqlstr &= " where PKSEQ = " & odrJ("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlstr)
                End While
            End If

            J060122更32 = True

        Catch ex As Exception
            ' Any failure, in the select or in any UPDATE, is rethrown with the method name in
            ' front of the message, and the original exception is kept as the inner exception.
            Throw New Exception("J060122更32 " & ex.Message, ex)
        Finally
            ' The reader is disposed both after a normal finish and after an exception.
            If odrJ IsNot Nothing Then odrJ.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Fills the per-division column groups of the selected DIV 08 rows from JISY07WK. A JISY07012
    ''' row receives one UPDATE for each matching work-table row, and each UPDATE touches only the
    ''' columns whose suffix equals that work row's DIV.
    ''' </summary>
    Public Function J060122更33(gikbn1 As Integer) As Boolean
        Dim odrJ As OdbcDataReader = Nothing
        Dim sqlstr As String

        J060122更33 = False

        '----------------------------------------------------------
        ' 1. 明細データ再計算
        '----------------------------------------------------------
        '計算
        sqlstr = "select "
        sqlstr &= " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr &= ",tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.DIV as tb1_DIV"
        sqlstr &= ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr &= ",tb1.J300101 as tb1_J300101"
        sqlstr &= ",tb1.J300102 as tb1_J300102"
        sqlstr &= ",tb1.J300103 as tb1_J300103"
        sqlstr &= ",tb1.J300104 as tb1_J300104"
        sqlstr &= ",tb1.J300105 as tb1_J300105"
        sqlstr &= ",tb1.J300106 as tb1_J300106"
        sqlstr &= ",tb1.J300107 as tb1_J300107"
        sqlstr &= ",tb1.J300201 as tb1_J300201"
        sqlstr &= ",tb1.J300202 as tb1_J300202"
        sqlstr &= ",tb1.J300203 as tb1_J300203"
        sqlstr &= ",tb1.J300204 as tb1_J300204"
        sqlstr &= ",tb1.J300205 as tb1_J300205"
        sqlstr &= ",tb1.J300206 as tb1_J300206"
        sqlstr &= ",tb1.J300207 as tb1_J300207"
        sqlstr &= ",tb1.J300301 as tb1_J300301"
        sqlstr &= ",tb1.J300302 as tb1_J300302"
        sqlstr &= ",tb1.J300303 as tb1_J300303"
        sqlstr &= ",tb1.J300304 as tb1_J300304"
        sqlstr &= ",tb1.J300305 as tb1_J300305"
        sqlstr &= ",tb1.J300306 as tb1_J300306"
        sqlstr &= ",tb1.J300307 as tb1_J300307"
        sqlstr &= ",tb1.J300401 as tb1_J300401"
        sqlstr &= ",tb1.J300402 as tb1_J300402"
        sqlstr &= ",tb1.J300403 as tb1_J300403"
        sqlstr &= ",tb1.J300404 as tb1_J300404"
        sqlstr &= ",tb1.J300405 as tb1_J300405"
        sqlstr &= ",tb1.J300406 as tb1_J300406"
        sqlstr &= ",tb1.J300407 as tb1_J300407"

        sqlstr &= ",tb1.J304001 as tb1_J304001"
        sqlstr &= ",tb1.J304002 as tb1_J304002"
        sqlstr &= ",tb1.J304003 as tb1_J304003"
        sqlstr &= ",tb1.J304004 as tb1_J304004"
        sqlstr &= ",tb1.J304005 as tb1_J304005"
        sqlstr &= ",tb1.J304006 as tb1_J304006"
        sqlstr &= ",tb1.J304007 as tb1_J304007"

        sqlstr &= ",tb1.J304101 as tb1_J304101"
        sqlstr &= ",tb1.J304102 as tb1_J304102"
        sqlstr &= ",tb1.J304103 as tb1_J304103"
        sqlstr &= ",tb1.J304104 as tb1_J304104"
        sqlstr &= ",tb1.J304105 as tb1_J304105"
        sqlstr &= ",tb1.J304106 as tb1_J304106"
        sqlstr &= ",tb1.J304107 as tb1_J304107"
        sqlstr &= ",tb1.J304401 as tb1_J304401"
        sqlstr &= ",tb1.J304402 as tb1_J304402"
        sqlstr &= ",tb1.J304403 as tb1_J304403"
        sqlstr &= ",tb1.J304404 as tb1_J304404"
        sqlstr &= ",tb1.J304405 as tb1_J304405"
        sqlstr &= ",tb1.J304406 as tb1_J304406"
        sqlstr &= ",tb1.J304407 as tb1_J304407"
        sqlstr &= ",tb1.J304501 as tb1_J304501"
        sqlstr &= ",tb1.J304502 as tb1_J304502"
        sqlstr &= ",tb1.J304503 as tb1_J304503"
        sqlstr &= ",tb1.J304504 as tb1_J304504"
        sqlstr &= ",tb1.J304505 as tb1_J304505"
        sqlstr &= ",tb1.J304506 as tb1_J304506"
        sqlstr &= ",tb1.J304507 as tb1_J304507"
        sqlstr &= ",tb1.J334101 as tb1_J334101"
        sqlstr &= ",tb1.J334102 as tb1_J334102"
        sqlstr &= ",tb1.J334103 as tb1_J334103"
        sqlstr &= ",tb1.J334104 as tb1_J334104"
        sqlstr &= ",tb1.J334105 as tb1_J334105"
        sqlstr &= ",tb1.J334106 as tb1_J334106"
        sqlstr &= ",tb1.J334107 as tb1_J334107"
        sqlstr &= ",tb1.J334501 as tb1_J334501"
        sqlstr &= ",tb1.J334502 as tb1_J334502"
        sqlstr &= ",tb1.J334503 as tb1_J334503"
        sqlstr &= ",tb1.J334504 as tb1_J334504"
        sqlstr &= ",tb1.J334505 as tb1_J334505"
        sqlstr &= ",tb1.J334506 as tb1_J334506"
        sqlstr &= ",tb1.J334507 as tb1_J334507"
        sqlstr &= ",tb1.J364101 as tb1_J364101"
        sqlstr &= ",tb1.J364102 as tb1_J364102"
        sqlstr &= ",tb1.J364103 as tb1_J364103"
        sqlstr &= ",tb1.J364104 as tb1_J364104"
        sqlstr &= ",tb1.J364105 as tb1_J364105"
        sqlstr &= ",tb1.J364106 as tb1_J364106"
        sqlstr &= ",tb1.J364107 as tb1_J364107"
        sqlstr &= ",tb1.J364501 as tb1_J364501"
        sqlstr &= ",tb1.J364502 as tb1_J364502"
        sqlstr &= ",tb1.J364503 as tb1_J364503"
        sqlstr &= ",tb1.J364504 as tb1_J364504"
        sqlstr &= ",tb1.J364505 as tb1_J364505"
        sqlstr &= ",tb1.J364506 as tb1_J364506"
        sqlstr &= ",tb1.J364507 as tb1_J364507"


        ' These work-table fields are the sources: J0001 to J0004 and J0040 are copied as text,
        ' J0041, J0341 and J0641 are amounts, and J0044 is the rate applied to each amount.
        sqlstr &= ",tb2.DIV as tb2_DIV"
        sqlstr &= ",tb2.J0001 as tb2_J0001"
        sqlstr &= ",tb2.J0002 as tb2_J0002"
        sqlstr &= ",tb2.J0003 as tb2_J0003"
        sqlstr &= ",tb2.J0004 as tb2_J0004"
        sqlstr &= ",tb2.J0040 as tb2_J0040"
        sqlstr &= ",tb2.J0041 as tb2_J0041"
        sqlstr &= ",tb2.J0044 as tb2_J0044"
        sqlstr &= ",tb2.J0341 as tb2_J0341"
        sqlstr &= ",tb2.J0641 as tb2_J0641"

        sqlstr &= " from JISY07012 as tb1"

        ' The join matches on NENDO, TCD and HCD only, so one DIV 08 row is returned once for
        ' every JISY07WK row of that insurer and year.
        sqlstr &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        sqlstr &= "  where "
        sqlstr &= "tb1.NENDO =  '" & FiscalYear & "' "
        sqlstr &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sqlstr &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " _
               & "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' tb2.DIV <= 7 limits the suffix built from it to 07 or lower, which keeps it inside the
        ' column groups that J060122更32 clears. The repeated NENDO, TCD and HCD equalities add
        ' nothing to the join condition.
        sqlstr &= " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb1.DIV = 08 and tb2.DIV <= 7"

        Try
            odrJ = _database.ExecuteSql2(sqlstr)

            If odrJ.HasRows Then
                While odrJ.Read

                    ' These variables are assigned again for every work row before use, so no
                    ' value carries over from one row to the next.
                    Dim lngKingaku As Decimal
                    Dim lngKingakuA As Decimal
                    Dim lngKingakuA1 As Decimal
                    Dim lngKingakuA2 As Decimal

                    ' Assigning a database NULL to a Decimal throws. That exception is caught
                    ' below and rethrown with the method name, and rows updated before it keep
                    ' their new values.
                    lngKingaku = odrJ("tb2_J0041")

                    ' The rate is passed through _common.Round with 4 as the digits argument and
                    ' ROUND_OFF. That rounded value is both stored in J3044xx and used in all
                    ' three products below.
                    lngKingakuA = _common.Round(odrJ("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    ' J0341 and J0641 are two further base amounts, each multiplied by the same
                    ' rate to give J3345xx and J3645xx.
                    lngKingakuA1 = odrJ("tb2_J0341")
                    lngKingakuA2 = odrJ("tb2_J0641")

                    sqlstr = "UPDATE JISY07012 SET "
                    ' The key columns are written back unchanged, exactly as in J060122更32.
                    sqlstr &= " NENDO =  '" & Replace(odrJ("tb1_NENDO") & "", "'", "''") & "'"
                    sqlstr &= ",TCD =  " & odrJ("tb1_TCD")
                    sqlstr &= ",HCD =  " & odrJ("tb1_HCD")
                    sqlstr &= ",DIV =  " & odrJ("tb1_DIV")
                    sqlstr &= ",CHKKEY =  '" & Replace(odrJ("tb1_CHKKEY") & "", "'", "''") & "'"

                    Dim z As Integer
                    ' z drives every column name below; for example, z = 3 formats as "03", so
                    ' J3041 becomes J304103. A duplicated work row with the same DIV simply
                    ' overwrites the same columns again.
                    z = odrJ("tb2_DIV")

                    ' The work-table text fields are escaped the same way as the key fields and
                    ' written into the matching J3001 to J3004 and J3040 columns for this
                    ' division.
                    sqlstr &= ",J3001" & z.ToString("d2") & "='" & Replace(odrJ("tb2_J0001") & "", "'", "''") & "'"
                    sqlstr &= ",J3002" & z.ToString("d2") & "='" & Replace(odrJ("tb2_J0002") & "", "'", "''") & "'"
                    sqlstr &= ",J3003" & z.ToString("d2") & "='" & Replace(odrJ("tb2_J0003") & "", "'", "''") & "'"
                    sqlstr &= ",J3004" & z.ToString("d2") & "='" & Replace(odrJ("tb2_J0004") & "", "'", "''") & "'"
                    sqlstr &= ",J3040" & z.ToString("d2") & "='" & Replace(odrJ("tb2_J0040") & "", "'", "''") & "'"

                    ' The Decimal amounts are joined into the SQL as numbers without quotes.
                    ' J3041xx keeps the unrounded base amount.
                    sqlstr &= ",J3041" & z.ToString("d2") & "=" & lngKingaku
                    sqlstr &= ",J3044" & z.ToString("d2") & "=" & lngKingakuA
                    ' Worked example: J0041 = 1000 and a rounded rate of 0.1234 give 123.4 before
                    ' the final _common.Round(…, 0, enmRoundType.ROUND_DOWN).
                    sqlstr &= ",J3045" & z.ToString("d2") & "=" & _common.Round(lngKingaku * lngKingakuA, 0, enmRoundType.ROUND_DOWN)

                    '退職
                    sqlstr &= ",J3341" & z.ToString("d2") & "=" & lngKingakuA1
                    ' Worked example: J0341 = 250 and a rounded rate of 0.1234 give 30.85, which
                    ' goes to _common.Round with 0 digits and ROUND_DOWN before being stored in
                    ' J3345xx.
                    sqlstr &= ",J3345" & z.ToString("d2") & "=" & _common.Round(lngKingakuA1 * lngKingakuA, 0, enmRoundType.ROUND_DOWN)

                    sqlstr &= ",J3641" & z.ToString("d2") & "=" & lngKingakuA2
                    ' The same calculation is applied to J0641, storing the base amount in J3641xx
                    ' and the product in J3645xx.
                    sqlstr &= ",J3645" & z.ToString("d2") & "=" & _common.Round(lngKingakuA2 * lngKingakuA, 0, enmRoundType.ROUND_DOWN)

                    ' The UPDATE is keyed only on the DIV 08 row's PKSEQ, so successive work rows
                    ' for the same insurer land on the same row, each filling a different suffix
                    ' group.
                    sqlstr &= " where PKSEQ = " & odrJ("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlstr)

                End While
            End If

            ' This point is reached only after every joined row has been updated, or when the join
            ' returned nothing.
            J060122更33 = True

        Catch ex As Exception
            ' Errors are wrapped with this method's name, the same way as in J060122更32.
            Throw New Exception("J060122更33 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every exit path, including a conversion error in the
            ' middle of the loop.
            If odrJ IsNot Nothing Then odrJ.Dispose()
        End Try

    End Function
End Class
