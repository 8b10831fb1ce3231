' Resets groups of columns in table HENY08032 for every row that matches the current fiscal year
' and prefecture, and either one insurer or every insurer flagged in 保険者マスタ. One SELECT is built
' as a string from FiscalYear, PrefectureNumber, InsurerNumber and the Category argument, then run
' through _database.ExecuteSql2. The resulting reader is walked row by row. For each row, a
' separate UPDATE keyed on PKSEQ is built and sent through _database.ExecuteSql before the next
' row is read, so the updates run while the reader is still open. In the H300/H304 and H400/H404
' column blocks, some column families are set to empty strings, some to zero, and the rest are
' written back with the values just read. The reader is disposed in a Finally block on every path,
' and any failure is rethrown with the method name prefixed.
Option Explicit On
Imports System.Web.HttpContext

Imports System
Imports System.Runtime.InteropServices

Imports System.Data.Odbc

Imports Microsoft.VisualBasic
Imports System.Math


Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports BRINOVAN.Codeplex.Data.Linq

Imports BRINOVAN.Codeplex

Partial Public Class ClsKousinH
    ''' <summary>
    ''' Category chooses the row set. A value of 0 limits the rows to the insurer in InsurerNumber,
    ''' 1 takes every insurer whose 保険者マスタ row has SEL = 1, and any other value matches no row. The
    ''' method returns True when the select and every update finish. On any error it throws instead,
    ''' so a caller never receives False from it.
    ''' </summary>
    Public Function H0703更CL2(ByVal Category As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it. Starting at Nothing lets
        ' that block tell whether ExecuteSql2 ever returned a reader.
        Dim objDr As OdbcDataReader = Nothing

        ' Set to True only after the loop completes. The Catch always rethrows, so this initial
        ' False is never returned.
        Dim blnReturn As Boolean = False
        Dim str As String
        ' Rebuilt from scratch inside the loop for each row, holding one UPDATE statement for that
        ' row's PKSEQ.
        Dim strupdatesql As String

        ' Each column is aliased with a tb1_ prefix, and the loop below reads values by these
        ' alias names. Renaming a column or alias here means changing the matching objDr(...)
        ' lookup as well.
        str = "select "
        str = str & " tb1.PKSEQ as tb1_PKSEQ"
        str = str & ",tb1.NENDO as tb1_NENDO"
        str = str & ",tb1.TUKI as tb1_TUKI"
        str = str & ",tb1.TCD as tb1_TCD"
        str = str & ",tb1.HCD as tb1_HCD"
        str = str & ",tb1.DIV as tb1_DIV"
        ' Each column family selected here comes as seven columns suffixed 01 to 07. The update
        ' writes the same seven suffixes for every family it touches, so a family added here
        ' should be added with all seven.
        str = str & ",tb1.H300101 as tb1_H300101"
        str = str & ",tb1.H300102 as tb1_H300102"
        str = str & ",tb1.H300103 as tb1_H300103"
        str = str & ",tb1.H300104 as tb1_H300104"
        str = str & ",tb1.H300105 as tb1_H300105"
        str = str & ",tb1.H300106 as tb1_H300106"
        str = str & ",tb1.H300107 as tb1_H300107"
        str = str & ",tb1.H300201 as tb1_H300201"
        str = str & ",tb1.H300202 as tb1_H300202"
        str = str & ",tb1.H300203 as tb1_H300203"
        str = str & ",tb1.H300204 as tb1_H300204"
        str = str & ",tb1.H300205 as tb1_H300205"
        str = str & ",tb1.H300206 as tb1_H300206"
        str = str & ",tb1.H300207 as tb1_H300207"
        str = str & ",tb1.H300301 as tb1_H300301"
        str = str & ",tb1.H300302 as tb1_H300302"
        str = str & ",tb1.H300303 as tb1_H300303"
        str = str & ",tb1.H300304 as tb1_H300304"
        str = str & ",tb1.H300305 as tb1_H300305"
        str = str & ",tb1.H300306 as tb1_H300306"
        str = str & ",tb1.H300307 as tb1_H300307"
        str = str & ",tb1.H300401 as tb1_H300401"
        str = str & ",tb1.H300402 as tb1_H300402"
        str = str & ",tb1.H300403 as tb1_H300403"
        str = str & ",tb1.H300404 as tb1_H300404"
        str = str & ",tb1.H300405 as tb1_H300405"
        str = str & ",tb1.H300406 as tb1_H300406"
        str = str & ",tb1.H300407 as tb1_H300407"
        ' The H304 block holds families 40, 41, 43, 44, 46, 47, 48 and 49. The H404 block further
        ' down has exactly the same set, and the update treats the two blocks identically.
        str = str & ",tb1.H304001 as tb1_H304001"
        str = str & ",tb1.H304002 as tb1_H304002"
        str = str & ",tb1.H304003 as tb1_H304003"
        str = str & ",tb1.H304004 as tb1_H304004"
        str = str & ",tb1.H304005 as tb1_H304005"
        str = str & ",tb1.H304006 as tb1_H304006"
        str = str & ",tb1.H304007 as tb1_H304007"
        str = str & ",tb1.H304101 as tb1_H304101"
        str = str & ",tb1.H304102 as tb1_H304102"
        str = str & ",tb1.H304103 as tb1_H304103"
        str = str & ",tb1.H304104 as tb1_H304104"
        str = str & ",tb1.H304105 as tb1_H304105"
        str = str & ",tb1.H304106 as tb1_H304106"
        str = str & ",tb1.H304107 as tb1_H304107"
        str = str & ",tb1.H304301 as tb1_H304301"
        str = str & ",tb1.H304302 as tb1_H304302"
        str = str & ",tb1.H304303 as tb1_H304303"
        str = str & ",tb1.H304304 as tb1_H304304"
        str = str & ",tb1.H304305 as tb1_H304305"
        str = str & ",tb1.H304306 as tb1_H304306"
        str = str & ",tb1.H304307 as tb1_H304307"
        str = str & ",tb1.H304401 as tb1_H304401"
        str = str & ",tb1.H304402 as tb1_H304402"
        str = str & ",tb1.H304403 as tb1_H304403"
        str = str & ",tb1.H304404 as tb1_H304404"
        str = str & ",tb1.H304405 as tb1_H304405"
        str = str & ",tb1.H304406 as tb1_H304406"
        str = str & ",tb1.H304407 as tb1_H304407"
        str = str & ",tb1.H304601 as tb1_H304601"
        str = str & ",tb1.H304602 as tb1_H304602"
        str = str & ",tb1.H304603 as tb1_H304603"
        str = str & ",tb1.H304604 as tb1_H304604"
        str = str & ",tb1.H304605 as tb1_H304605"
        str = str & ",tb1.H304606 as tb1_H304606"
        str = str & ",tb1.H304607 as tb1_H304607"
        str = str & ",tb1.H304701 as tb1_H304701"
        str = str & ",tb1.H304702 as tb1_H304702"
        str = str & ",tb1.H304703 as tb1_H304703"
        str = str & ",tb1.H304704 as tb1_H304704"
        str = str & ",tb1.H304705 as tb1_H304705"
        str = str & ",tb1.H304706 as tb1_H304706"
        str = str & ",tb1.H304707 as tb1_H304707"
        str = str & ",tb1.H304801 as tb1_H304801"
        str = str & ",tb1.H304802 as tb1_H304802"
        str = str & ",tb1.H304803 as tb1_H304803"
        str = str & ",tb1.H304804 as tb1_H304804"
        str = str & ",tb1.H304805 as tb1_H304805"
        str = str & ",tb1.H304806 as tb1_H304806"
        str = str & ",tb1.H304807 as tb1_H304807"
        str = str & ",tb1.H304901 as tb1_H304901"
        str = str & ",tb1.H304902 as tb1_H304902"
        str = str & ",tb1.H304903 as tb1_H304903"
        str = str & ",tb1.H304904 as tb1_H304904"
        str = str & ",tb1.H304905 as tb1_H304905"
        str = str & ",tb1.H304906 as tb1_H304906"
        str = str & ",tb1.H304907 as tb1_H304907"
        ' The H400 block mirrors the H300 block: families 01 to 04, with seven columns each.
        str = str & ",tb1.H400101 as tb1_H400101"
        str = str & ",tb1.H400102 as tb1_H400102"
        str = str & ",tb1.H400103 as tb1_H400103"
        str = str & ",tb1.H400104 as tb1_H400104"
        str = str & ",tb1.H400105 as tb1_H400105"
        str = str & ",tb1.H400106 as tb1_H400106"
        str = str & ",tb1.H400107 as tb1_H400107"
        str = str & ",tb1.H400201 as tb1_H400201"
        str = str & ",tb1.H400202 as tb1_H400202"
        str = str & ",tb1.H400203 as tb1_H400203"
        str = str & ",tb1.H400204 as tb1_H400204"
        str = str & ",tb1.H400205 as tb1_H400205"
        str = str & ",tb1.H400206 as tb1_H400206"
        str = str & ",tb1.H400207 as tb1_H400207"
        str = str & ",tb1.H400301 as tb1_H400301"
        str = str & ",tb1.H400302 as tb1_H400302"
        str = str & ",tb1.H400303 as tb1_H400303"
        str = str & ",tb1.H400304 as tb1_H400304"
        str = str & ",tb1.H400305 as tb1_H400305"
        str = str & ",tb1.H400306 as tb1_H400306"
        str = str & ",tb1.H400307 as tb1_H400307"
        str = str & ",tb1.H400401 as tb1_H400401"
        str = str & ",tb1.H400402 as tb1_H400402"
        str = str & ",tb1.H400403 as tb1_H400403"
        str = str & ",tb1.H400404 as tb1_H400404"
        str = str & ",tb1.H400405 as tb1_H400405"
        str = str & ",tb1.H400406 as tb1_H400406"
        str = str & ",tb1.H400407 as tb1_H400407"
        str = str & ",tb1.H404001 as tb1_H404001"
        str = str & ",tb1.H404002 as tb1_H404002"
        str = str & ",tb1.H404003 as tb1_H404003"
        str = str & ",tb1.H404004 as tb1_H404004"
        str = str & ",tb1.H404005 as tb1_H404005"
        str = str & ",tb1.H404006 as tb1_H404006"
        str = str & ",tb1.H404007 as tb1_H404007"
        str = str & ",tb1.H404101 as tb1_H404101"
        str = str & ",tb1.H404102 as tb1_H404102"
        str = str & ",tb1.H404103 as tb1_H404103"
        str = str & ",tb1.H404104 as tb1_H404104"
        str = str & ",tb1.H404105 as tb1_H404105"
        str = str & ",tb1.H404106 as tb1_H404106"
        str = str & ",tb1.H404107 as tb1_H404107"
        str = str & ",tb1.H404301 as tb1_H404301"
        str = str & ",tb1.H404302 as tb1_H404302"
        str = str & ",tb1.H404303 as tb1_H404303"
        str = str & ",tb1.H404304 as tb1_H404304"
        str = str & ",tb1.H404305 as tb1_H404305"
        str = str & ",tb1.H404306 as tb1_H404306"
        str = str & ",tb1.H404307 as tb1_H404307"
        str = str & ",tb1.H404401 as tb1_H404401"
        str = str & ",tb1.H404402 as tb1_H404402"
        str = str & ",tb1.H404403 as tb1_H404403"
        str = str & ",tb1.H404404 as tb1_H404404"
        str = str & ",tb1.H404405 as tb1_H404405"
        str = str & ",tb1.H404406 as tb1_H404406"
        str = str & ",tb1.H404407 as tb1_H404407"
        str = str & ",tb1.H404601 as tb1_H404601"
        str = str & ",tb1.H404602 as tb1_H404602"
        str = str & ",tb1.H404603 as tb1_H404603"
        str = str & ",tb1.H404604 as tb1_H404604"
        str = str & ",tb1.H404605 as tb1_H404605"
        str = str & ",tb1.H404606 as tb1_H404606"
        str = str & ",tb1.H404607 as tb1_H404607"
        str = str & ",tb1.H404701 as tb1_H404701"
        str = str & ",tb1.H404702 as tb1_H404702"
        str = str & ",tb1.H404703 as tb1_H404703"
        str = str & ",tb1.H404704 as tb1_H404704"
        str = str & ",tb1.H404705 as tb1_H404705"
        str = str & ",tb1.H404706 as tb1_H404706"
        str = str & ",tb1.H404707 as tb1_H404707"
        str = str & ",tb1.H404801 as tb1_H404801"
        str = str & ",tb1.H404802 as tb1_H404802"
        str = str & ",tb1.H404803 as tb1_H404803"
        str = str & ",tb1.H404804 as tb1_H404804"
        str = str & ",tb1.H404805 as tb1_H404805"
        str = str & ",tb1.H404806 as tb1_H404806"
        str = str & ",tb1.H404807 as tb1_H404807"
        str = str & ",tb1.H404901 as tb1_H404901"
        str = str & ",tb1.H404902 as tb1_H404902"
        str = str & ",tb1.H404903 as tb1_H404903"
        str = str & ",tb1.H404904 as tb1_H404904"
        str = str & ",tb1.H404905 as tb1_H404905"
        str = str & ",tb1.H404906 as tb1_H404906"
        str = str & ",tb1.H404907 as tb1_H404907"
        ' tb1 is the alias that the correlated subquery in the WHERE clause uses to refer back to
        ' the outer row's TCD and HCD.
        str = str & " from HENY08032 as tb1"
        ' FiscalYear is the only value quoted as text, with each single quote doubled, so one
        ' apostrophe reaches SQL as two. PrefectureNumber, InsurerNumber and Category are inserted
        ' unquoted as numbers. Because Category is pasted in as a literal, Category 0 gives 0 = 0
        ' and 0 = 1, so HCD = InsurerNumber decides. Category 1 gives 1 = 0 and 1 = 1, handing the
        ' choice to the subquery. If 保険者マスタ has no row for the TCD/HCD pair, the subquery yields
        ' NULL, the comparison is not true, and the row is left out.
        str = str & "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
        & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " _
        & " and   " & Category.ToString() & " = 0) or ( (select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD " _
        & " and  HCD = tb1.HCD)  = 1" _
        & " and   " & Category.ToString() & "= 1)) "

        ' The select and every update share this one Try, so a failure at any row stops the loop.
        ' This method does nothing to undo updates already sent for earlier rows.
        Try
            ' The reader returned here stays open for the whole loop while each UPDATE is sent
            ' through ExecuteSql on the same _database object.
            objDr = _database.ExecuteSql2(str)

            ' When nothing matches, the loop is skipped entirely and the method still reports
            ' success, having made no updates.
            If objDr.HasRows = True Then
                ' Each Read advances to the next selected row. That row's UPDATE is built and
                ' executed before the reader moves on, so rows are processed one at a time in
                ' reader order.
                While objDr.Read

                    'HENY08032
                    strupdatesql = "UPDATE HENY08032 SET "

                    'データがあればupateを作成
                    strupdatesql = strupdatesql + " NENDO =  '" & Replace(CStr(objDr("tb1_NENDO")), "'", "''") & "'"
                    ' NENDO, TCD, HCD and DIV are written back with the values just read, so the
                    ' key columns keep their current values. TCD, HCD and DIV go in unquoted as
                    ' numbers, while NENDO above is quoted with apostrophes doubled, as FiscalYear
                    ' is in the WHERE clause.
                    strupdatesql = strupdatesql + ",TCD =  " & objDr("tb1_TCD")
                    strupdatesql = strupdatesql + ",HCD =  " & objDr("tb1_HCD")
                    strupdatesql = strupdatesql + ",DIV =  " & objDr("tb1_DIV")
                    ' The H3001 to H3004 families (H300101 through H300407) receive an empty
                    ' string, not a number, so their current contents are discarded for the
                    ' matched row.
                    strupdatesql = strupdatesql + ",H300101 =  ''"
                    strupdatesql = strupdatesql + ",H300102 =  ''"
                    strupdatesql = strupdatesql + ",H300103 =  ''"
                    strupdatesql = strupdatesql + ",H300104 =  ''"
                    strupdatesql = strupdatesql + ",H300105 =  ''"
                    strupdatesql = strupdatesql + ",H300106 =  ''"
                    strupdatesql = strupdatesql + ",H300107 =  ''"
                    strupdatesql = strupdatesql + ",H300201 =  ''"
                    strupdatesql = strupdatesql + ",H300202 =  ''"
                    strupdatesql = strupdatesql + ",H300203 =  ''"
                    strupdatesql = strupdatesql + ",H300204 =  ''"
                    strupdatesql = strupdatesql + ",H300205 =  ''"
                    strupdatesql = strupdatesql + ",H300206 =  ''"
                    strupdatesql = strupdatesql + ",H300207 =  ''"
                    strupdatesql = strupdatesql + ",H300301 =  ''"
                    strupdatesql = strupdatesql + ",H300302 =  ''"
                    strupdatesql = strupdatesql + ",H300303 =  ''"
                    strupdatesql = strupdatesql + ",H300304 =  ''"
                    strupdatesql = strupdatesql + ",H300305 =  ''"
                    strupdatesql = strupdatesql + ",H300306 =  ''"
                    strupdatesql = strupdatesql + ",H300307 =  ''"
                    strupdatesql = strupdatesql + ",H300401 =  ''"
                    strupdatesql = strupdatesql + ",H300402 =  ''"
                    strupdatesql = strupdatesql + ",H300403 =  ''"
                    strupdatesql = strupdatesql + ",H300404 =  ''"
                    strupdatesql = strupdatesql + ",H300405 =  ''"
                    strupdatesql = strupdatesql + ",H300406 =  ''"
                    strupdatesql = strupdatesql + ",H300407 =  ''"
                    ' The H3040 family is cleared to empty strings like the H3001 to H3004
                    ' families. The H304 families that follow it are set numerically instead.
                    strupdatesql = strupdatesql + ",H304001 =  ''"
                    strupdatesql = strupdatesql + ",H304002 =  ''"
                    strupdatesql = strupdatesql + ",H304003 =  ''"
                    strupdatesql = strupdatesql + ",H304004 =  ''"
                    strupdatesql = strupdatesql + ",H304005 =  ''"
                    strupdatesql = strupdatesql + ",H304006 =  ''"
                    strupdatesql = strupdatesql + ",H304007 =  ''"
                    ' From here the H304 families are numeric. Families 41 and 43 are reset to
                    ' zero, 44 is carried over, 46 and 47 are zeroed, and 48 and 49 are carried
                    ' over. The literal 0 is concatenated, so the SQL text reads ,H304101 =  0.
                    strupdatesql = strupdatesql + ",H304101 =  " & 0
                    strupdatesql = strupdatesql + ",H304102 =  " & 0
                    strupdatesql = strupdatesql + ",H304103 =  " & 0
                    strupdatesql = strupdatesql + ",H304104 =  " & 0
                    strupdatesql = strupdatesql + ",H304105 =  " & 0
                    strupdatesql = strupdatesql + ",H304106 =  " & 0
                    strupdatesql = strupdatesql + ",H304107 =  " & 0
                    strupdatesql = strupdatesql + ",H304301 =  " & 0
                    strupdatesql = strupdatesql + ",H304302 =  " & 0
                    strupdatesql = strupdatesql + ",H304303 =  " & 0
                    strupdatesql = strupdatesql + ",H304304 =  " & 0
                    strupdatesql = strupdatesql + ",H304305 =  " & 0
                    strupdatesql = strupdatesql + ",H304306 =  " & 0
                    strupdatesql = strupdatesql + ",H304307 =  " & 0
                    ' The H3044 family keeps its current value. The value read for the same column
                    ' is written straight back without quotes, so the statement only parses if
                    ' that value renders as a numeric literal.
                    strupdatesql = strupdatesql + ",H304401 =  " & objDr("tb1_H304401")
                    strupdatesql = strupdatesql + ",H304402 =  " & objDr("tb1_H304402")
                    strupdatesql = strupdatesql + ",H304403 =  " & objDr("tb1_H304403")
                    strupdatesql = strupdatesql + ",H304404 =  " & objDr("tb1_H304404")
                    strupdatesql = strupdatesql + ",H304405 =  " & objDr("tb1_H304405")
                    strupdatesql = strupdatesql + ",H304406 =  " & objDr("tb1_H304406")
                    strupdatesql = strupdatesql + ",H304407 =  " & objDr("tb1_H304407")
                    ' The H3046 and H3047 families are set to zero, like H3041 and H3043 above.
                    strupdatesql = strupdatesql + ",H304601 =  " & 0
                    strupdatesql = strupdatesql + ",H304602 =  " & 0
                    strupdatesql = strupdatesql + ",H304603 =  " & 0
                    strupdatesql = strupdatesql + ",H304604 =  " & 0
                    strupdatesql = strupdatesql + ",H304605 =  " & 0
                    strupdatesql = strupdatesql + ",H304606 =  " & 0
                    strupdatesql = strupdatesql + ",H304607 =  " & 0
                    strupdatesql = strupdatesql + ",H304701 =  " & 0
                    strupdatesql = strupdatesql + ",H304702 =  " & 0
                    strupdatesql = strupdatesql + ",H304703 =  " & 0
                    strupdatesql = strupdatesql + ",H304704 =  " & 0
                    strupdatesql = strupdatesql + ",H304705 =  " & 0
                    strupdatesql = strupdatesql + ",H304706 =  " & 0
                    strupdatesql = strupdatesql + ",H304707 =  " & 0
                    ' The H3048 and H3049 families, like H3044, are copied back unchanged from the
                    ' row just read.
                    strupdatesql = strupdatesql + ",H304801 =  " & objDr("tb1_H304801")
                    strupdatesql = strupdatesql + ",H304802 =  " & objDr("tb1_H304802")
                    strupdatesql = strupdatesql + ",H304803 =  " & objDr("tb1_H304803")
                    strupdatesql = strupdatesql + ",H304804 =  " & objDr("tb1_H304804")
                    strupdatesql = strupdatesql + ",H304805 =  " & objDr("tb1_H304805")
                    strupdatesql = strupdatesql + ",H304806 =  " & objDr("tb1_H304806")
                    strupdatesql = strupdatesql + ",H304807 =  " & objDr("tb1_H304807")
                    strupdatesql = strupdatesql + ",H304901 =  " & objDr("tb1_H304901")
                    strupdatesql = strupdatesql + ",H304902 =  " & objDr("tb1_H304902")
                    strupdatesql = strupdatesql + ",H304903 =  " & objDr("tb1_H304903")
                    strupdatesql = strupdatesql + ",H304904 =  " & objDr("tb1_H304904")
                    strupdatesql = strupdatesql + ",H304905 =  " & objDr("tb1_H304905")
                    strupdatesql = strupdatesql + ",H304906 =  " & objDr("tb1_H304906")
                    strupdatesql = strupdatesql + ",H304907 =  " & objDr("tb1_H304907")
                    ' The H400 section repeats the H300 treatment exactly. Families H4001 to H4004
                    ' and H4040 become empty strings.
                    strupdatesql = strupdatesql + ",H400101 =  ''"
                    strupdatesql = strupdatesql + ",H400102 =  ''"
                    strupdatesql = strupdatesql + ",H400103 =  ''"
                    strupdatesql = strupdatesql + ",H400104 =  ''"
                    strupdatesql = strupdatesql + ",H400105 =  ''"
                    strupdatesql = strupdatesql + ",H400106 =  ''"
                    strupdatesql = strupdatesql + ",H400107 =  ''"
                    strupdatesql = strupdatesql + ",H400201 =  ''"
                    strupdatesql = strupdatesql + ",H400202 =  ''"
                    strupdatesql = strupdatesql + ",H400203 =  ''"
                    strupdatesql = strupdatesql + ",H400204 =  ''"
                    strupdatesql = strupdatesql + ",H400205 =  ''"
                    strupdatesql = strupdatesql + ",H400206 =  ''"
                    strupdatesql = strupdatesql + ",H400207 =  ''"
                    strupdatesql = strupdatesql + ",H400301 =  ''"
                    strupdatesql = strupdatesql + ",H400302 =  ''"
                    strupdatesql = strupdatesql + ",H400303 =  ''"
                    strupdatesql = strupdatesql + ",H400304 =  ''"
                    strupdatesql = strupdatesql + ",H400305 =  ''"
                    strupdatesql = strupdatesql + ",H400306 =  ''"
                    strupdatesql = strupdatesql + ",H400307 =  ''"
                    strupdatesql = strupdatesql + ",H400401 =  ''"
                    strupdatesql = strupdatesql + ",H400402 =  ''"
                    strupdatesql = strupdatesql + ",H400403 =  ''"
                    strupdatesql = strupdatesql + ",H400404 =  ''"
                    strupdatesql = strupdatesql + ",H400405 =  ''"
                    strupdatesql = strupdatesql + ",H400406 =  ''"
                    strupdatesql = strupdatesql + ",H400407 =  ''"
                    strupdatesql = strupdatesql + ",H404001 =  ''"
                    strupdatesql = strupdatesql + ",H404002 =  ''"
                    strupdatesql = strupdatesql + ",H404003 =  ''"
                    strupdatesql = strupdatesql + ",H404004 =  ''"
                    strupdatesql = strupdatesql + ",H404005 =  ''"
                    strupdatesql = strupdatesql + ",H404006 =  ''"
                    strupdatesql = strupdatesql + ",H404007 =  ''"
                    ' The H4041 and H4043 families are zeroed, matching H3041 and H3043.
                    strupdatesql = strupdatesql + ",H404101 =  " & 0
                    strupdatesql = strupdatesql + ",H404102 =  " & 0
                    strupdatesql = strupdatesql + ",H404103 =  " & 0
                    strupdatesql = strupdatesql + ",H404104 =  " & 0
                    strupdatesql = strupdatesql + ",H404105 =  " & 0
                    strupdatesql = strupdatesql + ",H404106 =  " & 0
                    strupdatesql = strupdatesql + ",H404107 =  " & 0
                    strupdatesql = strupdatesql + ",H404301 =  " & 0
                    strupdatesql = strupdatesql + ",H404302 =  " & 0
                    strupdatesql = strupdatesql + ",H404303 =  " & 0
                    strupdatesql = strupdatesql + ",H404304 =  " & 0
                    strupdatesql = strupdatesql + ",H404305 =  " & 0
                    strupdatesql = strupdatesql + ",H404306 =  " & 0
                    strupdatesql = strupdatesql + ",H404307 =  " & 0
                    ' The H4044 family is carried over from the read row, matching H3044.
                    strupdatesql = strupdatesql + ",H404401 =  " & objDr("tb1_H404401")
                    strupdatesql = strupdatesql + ",H404402 =  " & objDr("tb1_H404402")
                    strupdatesql = strupdatesql + ",H404403 =  " & objDr("tb1_H404403")
                    strupdatesql = strupdatesql + ",H404404 =  " & objDr("tb1_H404404")
                    strupdatesql = strupdatesql + ",H404405 =  " & objDr("tb1_H404405")
                    strupdatesql = strupdatesql + ",H404406 =  " & objDr("tb1_H404406")
                    strupdatesql = strupdatesql + ",H404407 =  " & objDr("tb1_H404407")
                    ' The H4046 and H4047 families are zeroed, matching H3046 and H3047.
                    strupdatesql = strupdatesql + ",H404601 =  " & 0
                    strupdatesql = strupdatesql + ",H404602 =  " & 0
                    strupdatesql = strupdatesql + ",H404603 =  " & 0
                    strupdatesql = strupdatesql + ",H404604 =  " & 0
                    strupdatesql = strupdatesql + ",H404605 =  " & 0
                    strupdatesql = strupdatesql + ",H404606 =  " & 0
                    strupdatesql = strupdatesql + ",H404607 =  " & 0
                    strupdatesql = strupdatesql + ",H404701 =  " & 0
                    strupdatesql = strupdatesql + ",H404702 =  " & 0
                    strupdatesql = strupdatesql + ",H404703 =  " & 0
                    strupdatesql = strupdatesql + ",H404704 =  " & 0
                    strupdatesql = strupdatesql + ",H404705 =  " & 0
                    strupdatesql = strupdatesql + ",H404706 =  " & 0
                    strupdatesql = strupdatesql + ",H404707 =  " & 0
                    ' The H4048 and H4049 families are carried over. The last SET item has no
                    ' trailing comma because the WHERE clause follows it directly.
                    strupdatesql = strupdatesql + ",H404801 =  " & objDr("tb1_H404801")
                    strupdatesql = strupdatesql + ",H404802 =  " & objDr("tb1_H404802")
                    strupdatesql = strupdatesql + ",H404803 =  " & objDr("tb1_H404803")
                    strupdatesql = strupdatesql + ",H404804 =  " & objDr("tb1_H404804")
                    strupdatesql = strupdatesql + ",H404805 =  " & objDr("tb1_H404805")
                    strupdatesql = strupdatesql + ",H404806 =  " & objDr("tb1_H404806")
                    strupdatesql = strupdatesql + ",H404807 =  " & objDr("tb1_H404807")
                    strupdatesql = strupdatesql + ",H404901 =  " & objDr("tb1_H404901")
                    strupdatesql = strupdatesql + ",H404902 =  " & objDr("tb1_H404902")
                    strupdatesql = strupdatesql + ",H404903 =  " & objDr("tb1_H404903")
                    strupdatesql = strupdatesql + ",H404904 =  " & objDr("tb1_H404904")
                    strupdatesql = strupdatesql + ",H404905 =  " & objDr("tb1_H404905")
                    strupdatesql = strupdatesql + ",H404906 =  " & objDr("tb1_H404906")
                    strupdatesql = strupdatesql + ",H404907 =  " & objDr("tb1_H404907")

                    ' Keying on PKSEQ aims each UPDATE at the row just read; it touches only that
                    ' row as long as PKSEQ values are unique in HENY08032.
                    strupdatesql = strupdatesql + " where PKSEQ = " & objDr("tb1_PKSEQ") & ";"

                    ' The statement is executed immediately for each row, and nothing it returns
                    ' is used here. A failing statement raises an exception, which the Catch below
                    ' wraps and rethrows.
                    _database.ExecuteSql(strupdatesql)


                End While
            End If

            ' Reached only when the select and the update for every row completed without an
            ' exception.
            blnReturn = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so callers can see which update routine failed and why.
            Throw New Exception("H0703更CL2 " + ex.Message, ex)

        Finally
            ' Runs on success and failure alike. The Nothing check covers the case where
            ' ExecuteSql2 threw before a reader was assigned.
            If objDr IsNot Nothing Then
                objDr.Dispose()
            End If

        End Try

        ' Always True here, because every failure path leaves through the Throw above.
        Return blnReturn

    End Function
End Class
