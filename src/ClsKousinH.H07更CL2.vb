' Blanks or zeroes most H result columns in table HENY08002 for one fiscal year and prefecture. It
' keeps the row keys and DIV, and writes back the values it read for the H3044, H3048 and H3049
' groups and their H4044, H4048 and H4049 counterparts. One SELECT picks the rows: either a single
' insurer or every insurer flagged in 保険者マスタ, depending on Category. Each returned row is then
' rewritten by its own UPDATE keyed on PKSEQ, issued while the reader is still being read. The
' filter uses FiscalYear, PrefectureNumber and InsurerNumber, which this method reads but never
' sets, and both statements run through _database. The method either returns True or throws.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Partial Public Class ClsKousinH

    '法律前
    Public Function H07更CL2(ByVal Category As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader; if that call throws, there is nothing to dispose.
        Dim RS As OdbcDataReader = Nothing
        ' Becomes True only after the last row's UPDATE has been issued; on any failure the Catch
        ' rethrows, so this False starting value is never returned.
        Dim ret As Boolean
        ret = False

        ' The statement text is built by concatenation, and every alias carries the tb1_ prefix.
        ' The loop below reads values back by exactly those alias names, so renaming an alias here
        ' without changing the matching RS(...) lookup makes the OdbcDataReader indexer throw
        ' IndexOutOfRangeException.
        Dim SQLSTR1 As String

        '法律前
        SQLSTR1 = "select "
        ' PKSEQ is the value each generated UPDATE uses in its WHERE clause, so it identifies the
        ' row that each statement rewrites.
        SQLSTR1 = SQLSTR1 & " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR1 = SQLSTR1 & ",tb1.NENDO as tb1_NENDO"
        SQLSTR1 = SQLSTR1 & ",tb1.TUKI as tb1_TUKI"
        SQLSTR1 = SQLSTR1 & ",tb1.TCD as tb1_TCD"
        SQLSTR1 = SQLSTR1 & ",tb1.HCD as tb1_HCD"
        SQLSTR1 = SQLSTR1 & ",tb1.DIV as tb1_DIV"
        ' Each H group has nine columns with suffixes 01 to 09. The groups run H3001 to H3004,
        ' then H3040 to H3049 without H3045, and the H400 side repeats the same layout.
        SQLSTR1 = SQLSTR1 & ",tb1.H300101 as tb1_H300101"
        SQLSTR1 = SQLSTR1 & ",tb1.H300102 as tb1_H300102"
        SQLSTR1 = SQLSTR1 & ",tb1.H300103 as tb1_H300103"
        SQLSTR1 = SQLSTR1 & ",tb1.H300104 as tb1_H300104"
        SQLSTR1 = SQLSTR1 & ",tb1.H300105 as tb1_H300105"
        SQLSTR1 = SQLSTR1 & ",tb1.H300106 as tb1_H300106"
        SQLSTR1 = SQLSTR1 & ",tb1.H300107 as tb1_H300107"
        SQLSTR1 = SQLSTR1 & ",tb1.H300108 as tb1_H300108"
        SQLSTR1 = SQLSTR1 & ",tb1.H300109 as tb1_H300109"
        SQLSTR1 = SQLSTR1 & ",tb1.H300201 as tb1_H300201"
        SQLSTR1 = SQLSTR1 & ",tb1.H300202 as tb1_H300202"
        SQLSTR1 = SQLSTR1 & ",tb1.H300203 as tb1_H300203"
        SQLSTR1 = SQLSTR1 & ",tb1.H300204 as tb1_H300204"
        SQLSTR1 = SQLSTR1 & ",tb1.H300205 as tb1_H300205"
        SQLSTR1 = SQLSTR1 & ",tb1.H300206 as tb1_H300206"
        SQLSTR1 = SQLSTR1 & ",tb1.H300207 as tb1_H300207"
        SQLSTR1 = SQLSTR1 & ",tb1.H300208 as tb1_H300208"
        SQLSTR1 = SQLSTR1 & ",tb1.H300209 as tb1_H300209"
        SQLSTR1 = SQLSTR1 & ",tb1.H300301 as tb1_H300301"
        SQLSTR1 = SQLSTR1 & ",tb1.H300302 as tb1_H300302"
        SQLSTR1 = SQLSTR1 & ",tb1.H300303 as tb1_H300303"
        SQLSTR1 = SQLSTR1 & ",tb1.H300304 as tb1_H300304"
        SQLSTR1 = SQLSTR1 & ",tb1.H300305 as tb1_H300305"
        SQLSTR1 = SQLSTR1 & ",tb1.H300306 as tb1_H300306"
        SQLSTR1 = SQLSTR1 & ",tb1.H300307 as tb1_H300307"
        SQLSTR1 = SQLSTR1 & ",tb1.H300308 as tb1_H300308"
        SQLSTR1 = SQLSTR1 & ",tb1.H300309 as tb1_H300309"
        SQLSTR1 = SQLSTR1 & ",tb1.H300401 as tb1_H300401"
        SQLSTR1 = SQLSTR1 & ",tb1.H300402 as tb1_H300402"
        SQLSTR1 = SQLSTR1 & ",tb1.H300403 as tb1_H300403"
        SQLSTR1 = SQLSTR1 & ",tb1.H300404 as tb1_H300404"
        SQLSTR1 = SQLSTR1 & ",tb1.H300405 as tb1_H300405"
        SQLSTR1 = SQLSTR1 & ",tb1.H300406 as tb1_H300406"
        SQLSTR1 = SQLSTR1 & ",tb1.H300407 as tb1_H300407"
        SQLSTR1 = SQLSTR1 & ",tb1.H300408 as tb1_H300408"
        SQLSTR1 = SQLSTR1 & ",tb1.H300409 as tb1_H300409"
        SQLSTR1 = SQLSTR1 & ",tb1.H304001 as tb1_H304001"
        SQLSTR1 = SQLSTR1 & ",tb1.H304002 as tb1_H304002"
        SQLSTR1 = SQLSTR1 & ",tb1.H304003 as tb1_H304003"
        SQLSTR1 = SQLSTR1 & ",tb1.H304004 as tb1_H304004"
        SQLSTR1 = SQLSTR1 & ",tb1.H304005 as tb1_H304005"
        SQLSTR1 = SQLSTR1 & ",tb1.H304006 as tb1_H304006"
        SQLSTR1 = SQLSTR1 & ",tb1.H304007 as tb1_H304007"
        SQLSTR1 = SQLSTR1 & ",tb1.H304008 as tb1_H304008"
        SQLSTR1 = SQLSTR1 & ",tb1.H304009 as tb1_H304009"
        SQLSTR1 = SQLSTR1 & ",tb1.H304101 as tb1_H304101"
        SQLSTR1 = SQLSTR1 & ",tb1.H304102 as tb1_H304102"
        SQLSTR1 = SQLSTR1 & ",tb1.H304103 as tb1_H304103"
        SQLSTR1 = SQLSTR1 & ",tb1.H304104 as tb1_H304104"
        SQLSTR1 = SQLSTR1 & ",tb1.H304105 as tb1_H304105"
        SQLSTR1 = SQLSTR1 & ",tb1.H304106 as tb1_H304106"
        SQLSTR1 = SQLSTR1 & ",tb1.H304107 as tb1_H304107"
        SQLSTR1 = SQLSTR1 & ",tb1.H304108 as tb1_H304108"
        SQLSTR1 = SQLSTR1 & ",tb1.H304109 as tb1_H304109"
        SQLSTR1 = SQLSTR1 & ",tb1.H304201 as tb1_H304201"
        SQLSTR1 = SQLSTR1 & ",tb1.H304202 as tb1_H304202"
        SQLSTR1 = SQLSTR1 & ",tb1.H304203 as tb1_H304203"
        SQLSTR1 = SQLSTR1 & ",tb1.H304204 as tb1_H304204"
        SQLSTR1 = SQLSTR1 & ",tb1.H304205 as tb1_H304205"
        SQLSTR1 = SQLSTR1 & ",tb1.H304206 as tb1_H304206"
        SQLSTR1 = SQLSTR1 & ",tb1.H304207 as tb1_H304207"
        SQLSTR1 = SQLSTR1 & ",tb1.H304208 as tb1_H304208"
        SQLSTR1 = SQLSTR1 & ",tb1.H304209 as tb1_H304209"
        SQLSTR1 = SQLSTR1 & ",tb1.H304301 as tb1_H304301"
        SQLSTR1 = SQLSTR1 & ",tb1.H304302 as tb1_H304302"
        SQLSTR1 = SQLSTR1 & ",tb1.H304303 as tb1_H304303"
        SQLSTR1 = SQLSTR1 & ",tb1.H304304 as tb1_H304304"
        SQLSTR1 = SQLSTR1 & ",tb1.H304305 as tb1_H304305"
        SQLSTR1 = SQLSTR1 & ",tb1.H304306 as tb1_H304306"
        SQLSTR1 = SQLSTR1 & ",tb1.H304307 as tb1_H304307"
        SQLSTR1 = SQLSTR1 & ",tb1.H304308 as tb1_H304308"
        SQLSTR1 = SQLSTR1 & ",tb1.H304309 as tb1_H304309"
        ' H3044 is the first group whose read value the loop writes back; the same holds for
        ' H3048, H3049 and their H404x counterparts, while every other H column is replaced with a
        ' constant.
        SQLSTR1 = SQLSTR1 & ",tb1.H304401 as tb1_H304401"
        SQLSTR1 = SQLSTR1 & ",tb1.H304402 as tb1_H304402"
        SQLSTR1 = SQLSTR1 & ",tb1.H304403 as tb1_H304403"
        SQLSTR1 = SQLSTR1 & ",tb1.H304404 as tb1_H304404"
        SQLSTR1 = SQLSTR1 & ",tb1.H304405 as tb1_H304405"
        SQLSTR1 = SQLSTR1 & ",tb1.H304406 as tb1_H304406"
        SQLSTR1 = SQLSTR1 & ",tb1.H304407 as tb1_H304407"
        SQLSTR1 = SQLSTR1 & ",tb1.H304408 as tb1_H304408"
        SQLSTR1 = SQLSTR1 & ",tb1.H304409 as tb1_H304409"
        SQLSTR1 = SQLSTR1 & ",tb1.H304601 as tb1_H304601"
        SQLSTR1 = SQLSTR1 & ",tb1.H304602 as tb1_H304602"
        SQLSTR1 = SQLSTR1 & ",tb1.H304603 as tb1_H304603"
        SQLSTR1 = SQLSTR1 & ",tb1.H304604 as tb1_H304604"
        SQLSTR1 = SQLSTR1 & ",tb1.H304605 as tb1_H304605"
        SQLSTR1 = SQLSTR1 & ",tb1.H304606 as tb1_H304606"
        SQLSTR1 = SQLSTR1 & ",tb1.H304607 as tb1_H304607"
        SQLSTR1 = SQLSTR1 & ",tb1.H304608 as tb1_H304608"
        SQLSTR1 = SQLSTR1 & ",tb1.H304609 as tb1_H304609"
        SQLSTR1 = SQLSTR1 & ",tb1.H304701 as tb1_H304701"
        SQLSTR1 = SQLSTR1 & ",tb1.H304702 as tb1_H304702"
        SQLSTR1 = SQLSTR1 & ",tb1.H304703 as tb1_H304703"
        SQLSTR1 = SQLSTR1 & ",tb1.H304704 as tb1_H304704"
        SQLSTR1 = SQLSTR1 & ",tb1.H304705 as tb1_H304705"
        SQLSTR1 = SQLSTR1 & ",tb1.H304706 as tb1_H304706"
        SQLSTR1 = SQLSTR1 & ",tb1.H304707 as tb1_H304707"
        SQLSTR1 = SQLSTR1 & ",tb1.H304708 as tb1_H304708"
        SQLSTR1 = SQLSTR1 & ",tb1.H304709 as tb1_H304709"
        SQLSTR1 = SQLSTR1 & ",tb1.H304801 as tb1_H304801"
        SQLSTR1 = SQLSTR1 & ",tb1.H304802 as tb1_H304802"
        SQLSTR1 = SQLSTR1 & ",tb1.H304803 as tb1_H304803"
        SQLSTR1 = SQLSTR1 & ",tb1.H304804 as tb1_H304804"
        SQLSTR1 = SQLSTR1 & ",tb1.H304805 as tb1_H304805"
        SQLSTR1 = SQLSTR1 & ",tb1.H304806 as tb1_H304806"
        SQLSTR1 = SQLSTR1 & ",tb1.H304807 as tb1_H304807"
        SQLSTR1 = SQLSTR1 & ",tb1.H304808 as tb1_H304808"
        SQLSTR1 = SQLSTR1 & ",tb1.H304809 as tb1_H304809"
        SQLSTR1 = SQLSTR1 & ",tb1.H304901 as tb1_H304901"
        SQLSTR1 = SQLSTR1 & ",tb1.H304902 as tb1_H304902"
        SQLSTR1 = SQLSTR1 & ",tb1.H304903 as tb1_H304903"
        SQLSTR1 = SQLSTR1 & ",tb1.H304904 as tb1_H304904"
        SQLSTR1 = SQLSTR1 & ",tb1.H304905 as tb1_H304905"
        SQLSTR1 = SQLSTR1 & ",tb1.H304906 as tb1_H304906"
        SQLSTR1 = SQLSTR1 & ",tb1.H304907 as tb1_H304907"
        SQLSTR1 = SQLSTR1 & ",tb1.H304908 as tb1_H304908"
        SQLSTR1 = SQLSTR1 & ",tb1.H304909 as tb1_H304909"
        ' Start of the H400 columns, selected in the same order and group layout as the H300
        ' columns above.
        SQLSTR1 = SQLSTR1 & ",tb1.H400101 as tb1_H400101"
        SQLSTR1 = SQLSTR1 & ",tb1.H400102 as tb1_H400102"
        SQLSTR1 = SQLSTR1 & ",tb1.H400103 as tb1_H400103"
        SQLSTR1 = SQLSTR1 & ",tb1.H400104 as tb1_H400104"
        SQLSTR1 = SQLSTR1 & ",tb1.H400105 as tb1_H400105"
        SQLSTR1 = SQLSTR1 & ",tb1.H400106 as tb1_H400106"
        SQLSTR1 = SQLSTR1 & ",tb1.H400107 as tb1_H400107"
        SQLSTR1 = SQLSTR1 & ",tb1.H400108 as tb1_H400108"
        SQLSTR1 = SQLSTR1 & ",tb1.H400109 as tb1_H400109"
        SQLSTR1 = SQLSTR1 & ",tb1.H400201 as tb1_H400201"
        SQLSTR1 = SQLSTR1 & ",tb1.H400202 as tb1_H400202"
        SQLSTR1 = SQLSTR1 & ",tb1.H400203 as tb1_H400203"
        SQLSTR1 = SQLSTR1 & ",tb1.H400204 as tb1_H400204"
        SQLSTR1 = SQLSTR1 & ",tb1.H400205 as tb1_H400205"
        SQLSTR1 = SQLSTR1 & ",tb1.H400206 as tb1_H400206"
        SQLSTR1 = SQLSTR1 & ",tb1.H400207 as tb1_H400207"
        SQLSTR1 = SQLSTR1 & ",tb1.H400208 as tb1_H400208"
        SQLSTR1 = SQLSTR1 & ",tb1.H400209 as tb1_H400209"
        SQLSTR1 = SQLSTR1 & ",tb1.H400301 as tb1_H400301"
        SQLSTR1 = SQLSTR1 & ",tb1.H400302 as tb1_H400302"
        SQLSTR1 = SQLSTR1 & ",tb1.H400303 as tb1_H400303"
        SQLSTR1 = SQLSTR1 & ",tb1.H400304 as tb1_H400304"
        SQLSTR1 = SQLSTR1 & ",tb1.H400305 as tb1_H400305"
        SQLSTR1 = SQLSTR1 & ",tb1.H400306 as tb1_H400306"
        SQLSTR1 = SQLSTR1 & ",tb1.H400307 as tb1_H400307"
        SQLSTR1 = SQLSTR1 & ",tb1.H400308 as tb1_H400308"
        SQLSTR1 = SQLSTR1 & ",tb1.H400309 as tb1_H400309"
        SQLSTR1 = SQLSTR1 & ",tb1.H400401 as tb1_H400401"
        SQLSTR1 = SQLSTR1 & ",tb1.H400402 as tb1_H400402"
        SQLSTR1 = SQLSTR1 & ",tb1.H400403 as tb1_H400403"
        SQLSTR1 = SQLSTR1 & ",tb1.H400404 as tb1_H400404"
        SQLSTR1 = SQLSTR1 & ",tb1.H400405 as tb1_H400405"
        SQLSTR1 = SQLSTR1 & ",tb1.H400406 as tb1_H400406"
        SQLSTR1 = SQLSTR1 & ",tb1.H400407 as tb1_H400407"
        SQLSTR1 = SQLSTR1 & ",tb1.H400408 as tb1_H400408"
        SQLSTR1 = SQLSTR1 & ",tb1.H400409 as tb1_H400409"
        SQLSTR1 = SQLSTR1 & ",tb1.H404001 as tb1_H404001"
        SQLSTR1 = SQLSTR1 & ",tb1.H404002 as tb1_H404002"
        SQLSTR1 = SQLSTR1 & ",tb1.H404003 as tb1_H404003"
        SQLSTR1 = SQLSTR1 & ",tb1.H404004 as tb1_H404004"
        SQLSTR1 = SQLSTR1 & ",tb1.H404005 as tb1_H404005"
        SQLSTR1 = SQLSTR1 & ",tb1.H404006 as tb1_H404006"
        SQLSTR1 = SQLSTR1 & ",tb1.H404007 as tb1_H404007"
        SQLSTR1 = SQLSTR1 & ",tb1.H404008 as tb1_H404008"
        SQLSTR1 = SQLSTR1 & ",tb1.H404009 as tb1_H404009"
        SQLSTR1 = SQLSTR1 & ",tb1.H404101 as tb1_H404101"
        SQLSTR1 = SQLSTR1 & ",tb1.H404102 as tb1_H404102"
        SQLSTR1 = SQLSTR1 & ",tb1.H404103 as tb1_H404103"
        SQLSTR1 = SQLSTR1 & ",tb1.H404104 as tb1_H404104"
        SQLSTR1 = SQLSTR1 & ",tb1.H404105 as tb1_H404105"
        SQLSTR1 = SQLSTR1 & ",tb1.H404106 as tb1_H404106"
        SQLSTR1 = SQLSTR1 & ",tb1.H404107 as tb1_H404107"
        SQLSTR1 = SQLSTR1 & ",tb1.H404108 as tb1_H404108"
        SQLSTR1 = SQLSTR1 & ",tb1.H404109 as tb1_H404109"
        SQLSTR1 = SQLSTR1 & ",tb1.H404201 as tb1_H404201"
        SQLSTR1 = SQLSTR1 & ",tb1.H404202 as tb1_H404202"
        SQLSTR1 = SQLSTR1 & ",tb1.H404203 as tb1_H404203"
        SQLSTR1 = SQLSTR1 & ",tb1.H404204 as tb1_H404204"
        SQLSTR1 = SQLSTR1 & ",tb1.H404205 as tb1_H404205"
        SQLSTR1 = SQLSTR1 & ",tb1.H404206 as tb1_H404206"
        SQLSTR1 = SQLSTR1 & ",tb1.H404207 as tb1_H404207"
        SQLSTR1 = SQLSTR1 & ",tb1.H404208 as tb1_H404208"
        SQLSTR1 = SQLSTR1 & ",tb1.H404209 as tb1_H404209"
        SQLSTR1 = SQLSTR1 & ",tb1.H404301 as tb1_H404301"
        SQLSTR1 = SQLSTR1 & ",tb1.H404302 as tb1_H404302"
        SQLSTR1 = SQLSTR1 & ",tb1.H404303 as tb1_H404303"
        SQLSTR1 = SQLSTR1 & ",tb1.H404304 as tb1_H404304"
        SQLSTR1 = SQLSTR1 & ",tb1.H404305 as tb1_H404305"
        SQLSTR1 = SQLSTR1 & ",tb1.H404306 as tb1_H404306"
        SQLSTR1 = SQLSTR1 & ",tb1.H404307 as tb1_H404307"
        SQLSTR1 = SQLSTR1 & ",tb1.H404308 as tb1_H404308"
        SQLSTR1 = SQLSTR1 & ",tb1.H404309 as tb1_H404309"
        SQLSTR1 = SQLSTR1 & ",tb1.H404401 as tb1_H404401"
        SQLSTR1 = SQLSTR1 & ",tb1.H404402 as tb1_H404402"
        SQLSTR1 = SQLSTR1 & ",tb1.H404403 as tb1_H404403"
        SQLSTR1 = SQLSTR1 & ",tb1.H404404 as tb1_H404404"
        SQLSTR1 = SQLSTR1 & ",tb1.H404405 as tb1_H404405"
        SQLSTR1 = SQLSTR1 & ",tb1.H404406 as tb1_H404406"
        SQLSTR1 = SQLSTR1 & ",tb1.H404407 as tb1_H404407"
        SQLSTR1 = SQLSTR1 & ",tb1.H404408 as tb1_H404408"
        SQLSTR1 = SQLSTR1 & ",tb1.H404409 as tb1_H404409"
        SQLSTR1 = SQLSTR1 & ",tb1.H404601 as tb1_H404601"
        SQLSTR1 = SQLSTR1 & ",tb1.H404602 as tb1_H404602"
        SQLSTR1 = SQLSTR1 & ",tb1.H404603 as tb1_H404603"
        SQLSTR1 = SQLSTR1 & ",tb1.H404604 as tb1_H404604"
        SQLSTR1 = SQLSTR1 & ",tb1.H404605 as tb1_H404605"
        SQLSTR1 = SQLSTR1 & ",tb1.H404606 as tb1_H404606"
        SQLSTR1 = SQLSTR1 & ",tb1.H404607 as tb1_H404607"
        SQLSTR1 = SQLSTR1 & ",tb1.H404608 as tb1_H404608"
        SQLSTR1 = SQLSTR1 & ",tb1.H404609 as tb1_H404609"
        SQLSTR1 = SQLSTR1 & ",tb1.H404701 as tb1_H404701"
        SQLSTR1 = SQLSTR1 & ",tb1.H404702 as tb1_H404702"
        SQLSTR1 = SQLSTR1 & ",tb1.H404703 as tb1_H404703"
        SQLSTR1 = SQLSTR1 & ",tb1.H404704 as tb1_H404704"
        SQLSTR1 = SQLSTR1 & ",tb1.H404705 as tb1_H404705"
        SQLSTR1 = SQLSTR1 & ",tb1.H404706 as tb1_H404706"
        SQLSTR1 = SQLSTR1 & ",tb1.H404707 as tb1_H404707"
        SQLSTR1 = SQLSTR1 & ",tb1.H404708 as tb1_H404708"
        SQLSTR1 = SQLSTR1 & ",tb1.H404709 as tb1_H404709"
        SQLSTR1 = SQLSTR1 & ",tb1.H404801 as tb1_H404801"
        SQLSTR1 = SQLSTR1 & ",tb1.H404802 as tb1_H404802"
        SQLSTR1 = SQLSTR1 & ",tb1.H404803 as tb1_H404803"
        SQLSTR1 = SQLSTR1 & ",tb1.H404804 as tb1_H404804"
        SQLSTR1 = SQLSTR1 & ",tb1.H404805 as tb1_H404805"
        SQLSTR1 = SQLSTR1 & ",tb1.H404806 as tb1_H404806"
        SQLSTR1 = SQLSTR1 & ",tb1.H404807 as tb1_H404807"
        SQLSTR1 = SQLSTR1 & ",tb1.H404808 as tb1_H404808"
        SQLSTR1 = SQLSTR1 & ",tb1.H404809 as tb1_H404809"
        SQLSTR1 = SQLSTR1 & ",tb1.H404901 as tb1_H404901"
        SQLSTR1 = SQLSTR1 & ",tb1.H404902 as tb1_H404902"
        SQLSTR1 = SQLSTR1 & ",tb1.H404903 as tb1_H404903"
        SQLSTR1 = SQLSTR1 & ",tb1.H404904 as tb1_H404904"
        SQLSTR1 = SQLSTR1 & ",tb1.H404905 as tb1_H404905"
        SQLSTR1 = SQLSTR1 & ",tb1.H404906 as tb1_H404906"
        SQLSTR1 = SQLSTR1 & ",tb1.H404907 as tb1_H404907"
        SQLSTR1 = SQLSTR1 & ",tb1.H404908 as tb1_H404908"
        SQLSTR1 = SQLSTR1 & ",tb1.H404909 as tb1_H404909"
        ' tb1 is the alias the correlated subquery below uses to reach the outer row. Under
        ' standard SQL that subquery yields NULL when 保険者マスタ has no row for the pair, so the SEL =
        ' 1 test fails and the row is skipped. More than one master row for the same TCD and HCD
        ' raises an error instead of selecting.
        SQLSTR1 = SQLSTR1 & " from HENY08002 as tb1"
        ' NENDO is matched as a quoted string; the other values are spliced in unquoted. Category
        ' picks the branch. With 0 the text reads '0 = 0' and '0= 1', which selects only HCD =
        ' InsurerNumber. With 1 it reads '1 = 0' and '1= 1', which selects every HCD whose 保険者マスタ
        ' row has SEL = 1. Any other value, such as 2, makes both branches false, so nothing is
        ' selected or updated and True is still returned.
        SQLSTR1 = SQLSTR1 & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                          & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                          & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                          & " and   " & Category.ToString & " = 0)" _
                          & " or ( " _
                          & "(select SEL from 保険者マスタ where " _
                          & " TCD = tb1.TCD " _
                          & " and  HCD = tb1.HCD)  = 1 " _
                          & " and   " & Category.ToString & "= 1)) "

        ' Both the SELECT and every per-row UPDATE sit inside this block, so any failure is
        ' wrapped by the Catch, and the reader is still disposed by the Finally.
        Try

            '法律前
            RS = _database.ExecuteSql2(SQLSTR1)
            ' HasRows is false when no row matched the filter; the loop is then skipped and the
            ' method still reports success.
            If RS.HasRows Then
                ' Rebuilt from scratch on every row, so no fragment of one row's statement carries
                ' into the next.
                Dim saveSQL As String
                ' Each UPDATE is issued while this reader is still open on the current row.
                ' Statements are sent one at a time, so if a later row fails, the earlier rows'
                ' updates have already been passed to ExecuteSql and nothing here reverses them.
                While RS.Read
                    saveSQL = "UPDATE HENY08002 SET "
                    ' NENDO, TCD, HCD and DIV are assigned the values just read from the same row,
                    ' so they stay unchanged as long as their text form round-trips. NENDO is
                    ' quoted as a string; TCD, HCD and DIV are written as bare literals.
                    saveSQL += " NENDO =  '" & RS("tb1_NENDO") & "'"
                    saveSQL += ",TCD =  " & RS("tb1_TCD")
                    saveSQL += ",HCD =  " & RS("tb1_HCD")
                    saveSQL += ",DIV =  " & RS("tb1_DIV")
                    ' From here the H3001 to H3004 groups and H3040 are set to the empty string
                    ' literal, so those columns must accept text.
                    saveSQL += ",H300101 =  ''"
                    saveSQL += ",H300102 =  ''"
                    saveSQL += ",H300103 =  ''"
                    saveSQL += ",H300104 =  ''"
                    saveSQL += ",H300105 =  ''"
                    saveSQL += ",H300106 =  ''"
                    saveSQL += ",H300107 =  ''"
                    saveSQL += ",H300108 =  ''"
                    saveSQL += ",H300109 =  ''"
                    saveSQL += ",H300201 =  ''"
                    saveSQL += ",H300202 =  ''"
                    saveSQL += ",H300203 =  ''"
                    saveSQL += ",H300204 =  ''"
                    saveSQL += ",H300205 =  ''"
                    saveSQL += ",H300206 =  ''"
                    saveSQL += ",H300207 =  ''"
                    saveSQL += ",H300208 =  ''"
                    saveSQL += ",H300209 =  ''"
                    saveSQL += ",H300301 =  ''"
                    saveSQL += ",H300302 =  ''"
                    saveSQL += ",H300303 =  ''"
                    saveSQL += ",H300304 =  ''"
                    saveSQL += ",H300305 =  ''"
                    saveSQL += ",H300306 =  ''"
                    saveSQL += ",H300307 =  ''"
                    saveSQL += ",H300308 =  ''"
                    saveSQL += ",H300309 =  ''"
                    saveSQL += ",H300401 =  ''"
                    saveSQL += ",H300402 =  ''"
                    saveSQL += ",H300403 =  ''"
                    saveSQL += ",H300404 =  ''"
                    saveSQL += ",H300405 =  ''"
                    saveSQL += ",H300406 =  ''"
                    saveSQL += ",H300407 =  ''"
                    saveSQL += ",H300408 =  ''"
                    saveSQL += ",H300409 =  ''"
                    saveSQL += ",H304001 =  ''"
                    saveSQL += ",H304002 =  ''"
                    saveSQL += ",H304003 =  ''"
                    saveSQL += ",H304004 =  ''"
                    saveSQL += ",H304005 =  ''"
                    saveSQL += ",H304006 =  ''"
                    saveSQL += ",H304007 =  ''"
                    saveSQL += ",H304008 =  ''"
                    saveSQL += ",H304009 =  ''"
                    ' The H3041 to H3043 groups are zeroed. VB's & turns the integer 0 into the
                    ' text "0", so the SQL receives a plain numeric literal such as ',H304101 =
                    ' 0'.
                    saveSQL += ",H304101 =  " & 0
                    saveSQL += ",H304102 =  " & 0
                    saveSQL += ",H304103 =  " & 0
                    saveSQL += ",H304104 =  " & 0
                    saveSQL += ",H304105 =  " & 0
                    saveSQL += ",H304106 =  " & 0
                    saveSQL += ",H304107 =  " & 0
                    saveSQL += ",H304108 =  " & 0
                    saveSQL += ",H304109 =  " & 0
                    saveSQL += ",H304201 =  " & 0
                    saveSQL += ",H304202 =  " & 0
                    saveSQL += ",H304203 =  " & 0
                    saveSQL += ",H304204 =  " & 0
                    saveSQL += ",H304205 =  " & 0
                    saveSQL += ",H304206 =  " & 0
                    saveSQL += ",H304207 =  " & 0
                    saveSQL += ",H304208 =  " & 0
                    saveSQL += ",H304209 =  " & 0
                    saveSQL += ",H304301 =  " & 0
                    saveSQL += ",H304302 =  " & 0
                    saveSQL += ",H304303 =  " & 0
                    saveSQL += ",H304304 =  " & 0
                    saveSQL += ",H304305 =  " & 0
                    saveSQL += ",H304306 =  " & 0
                    saveSQL += ",H304307 =  " & 0
                    saveSQL += ",H304308 =  " & 0
                    saveSQL += ",H304309 =  " & 0
                    ' H3044 is copied back from the current row. The value is turned into text by
                    ' & and inserted without quotes, so a stored 12 produces ',H304401 =  12'. The
                    ' column ends up holding what it held before, which is how this group survives
                    ' the reset.
                    saveSQL += ",H304401 =  " & RS("tb1_H304401")
                    saveSQL += ",H304402 =  " & RS("tb1_H304402")
                    saveSQL += ",H304403 =  " & RS("tb1_H304403")
                    saveSQL += ",H304404 =  " & RS("tb1_H304404")
                    saveSQL += ",H304405 =  " & RS("tb1_H304405")
                    saveSQL += ",H304406 =  " & RS("tb1_H304406")
                    saveSQL += ",H304407 =  " & RS("tb1_H304407")
                    saveSQL += ",H304408 =  " & RS("tb1_H304408")
                    saveSQL += ",H304409 =  " & RS("tb1_H304409")
                    ' H3046 and H3047 are zeroed just like H3041 to H3043; H3045 appears in
                    ' neither statement.
                    saveSQL += ",H304601 =  " & 0
                    saveSQL += ",H304602 =  " & 0
                    saveSQL += ",H304603 =  " & 0
                    saveSQL += ",H304604 =  " & 0
                    saveSQL += ",H304605 =  " & 0
                    saveSQL += ",H304606 =  " & 0
                    saveSQL += ",H304607 =  " & 0
                    saveSQL += ",H304608 =  " & 0
                    saveSQL += ",H304609 =  " & 0
                    saveSQL += ",H304701 =  " & 0
                    saveSQL += ",H304702 =  " & 0
                    saveSQL += ",H304703 =  " & 0
                    saveSQL += ",H304704 =  " & 0
                    saveSQL += ",H304705 =  " & 0
                    saveSQL += ",H304706 =  " & 0
                    saveSQL += ",H304707 =  " & 0
                    saveSQL += ",H304708 =  " & 0
                    saveSQL += ",H304709 =  " & 0
                    ' H3048 and H3049 are kept the same way as H3044, by writing back the values
                    ' read in the SELECT.
                    saveSQL += ",H304801 =  " & RS("tb1_H304801")
                    saveSQL += ",H304802 =  " & RS("tb1_H304802")
                    saveSQL += ",H304803 =  " & RS("tb1_H304803")
                    saveSQL += ",H304804 =  " & RS("tb1_H304804")
                    saveSQL += ",H304805 =  " & RS("tb1_H304805")
                    saveSQL += ",H304806 =  " & RS("tb1_H304806")
                    saveSQL += ",H304807 =  " & RS("tb1_H304807")
                    saveSQL += ",H304808 =  " & RS("tb1_H304808")
                    saveSQL += ",H304809 =  " & RS("tb1_H304809")
                    saveSQL += ",H304901 =  " & RS("tb1_H304901")
                    saveSQL += ",H304902 =  " & RS("tb1_H304902")
                    saveSQL += ",H304903 =  " & RS("tb1_H304903")
                    saveSQL += ",H304904 =  " & RS("tb1_H304904")
                    saveSQL += ",H304905 =  " & RS("tb1_H304905")
                    saveSQL += ",H304906 =  " & RS("tb1_H304906")
                    saveSQL += ",H304907 =  " & RS("tb1_H304907")
                    saveSQL += ",H304908 =  " & RS("tb1_H304908")
                    saveSQL += ",H304909 =  " & RS("tb1_H304909")
                    ' The H400 half repeats the H300 treatment: H4001 to H4004 and H4040 become
                    ' empty strings; H4041 to H4043, H4046 and H4047 become 0; and H4044, H4048
                    ' and H4049 are copied back. The two halves are written out separately, so a
                    ' column added to one half is not added to the other.
                    saveSQL += ",H400101 =  ''"
                    saveSQL += ",H400102 =  ''"
                    saveSQL += ",H400103 =  ''"
                    saveSQL += ",H400104 =  ''"
                    saveSQL += ",H400105 =  ''"
                    saveSQL += ",H400106 =  ''"
                    saveSQL += ",H400107 =  ''"
                    saveSQL += ",H400108 =  ''"
                    saveSQL += ",H400109 =  ''"
                    saveSQL += ",H400201 =  ''"
                    saveSQL += ",H400202 =  ''"
                    saveSQL += ",H400203 =  ''"
                    saveSQL += ",H400204 =  ''"
                    saveSQL += ",H400205 =  ''"
                    saveSQL += ",H400206 =  ''"
                    saveSQL += ",H400207 =  ''"
                    saveSQL += ",H400208 =  ''"
                    saveSQL += ",H400209 =  ''"
                    saveSQL += ",H400301 =  ''"
                    saveSQL += ",H400302 =  ''"
                    saveSQL += ",H400303 =  ''"
                    saveSQL += ",H400304 =  ''"
                    saveSQL += ",H400305 =  ''"
                    saveSQL += ",H400306 =  ''"
                    saveSQL += ",H400307 =  ''"
                    saveSQL += ",H400308 =  ''"
                    saveSQL += ",H400309 =  ''"
                    saveSQL += ",H400401 =  ''"
                    saveSQL += ",H400402 =  ''"
                    saveSQL += ",H400403 =  ''"
                    saveSQL += ",H400404 =  ''"
                    saveSQL += ",H400405 =  ''"
                    saveSQL += ",H400406 =  ''"
                    saveSQL += ",H400407 =  ''"
                    saveSQL += ",H400408 =  ''"
                    saveSQL += ",H400409 =  ''"
                    ' H4040 is blanked like H3040, matching the text treatment of the H4001 to
                    ' H4004 groups above it.
                    saveSQL += ",H404001 =  ''"
                    saveSQL += ",H404002 =  ''"
                    saveSQL += ",H404003 =  ''"
                    saveSQL += ",H404004 =  ''"
                    saveSQL += ",H404005 =  ''"
                    saveSQL += ",H404006 =  ''"
                    saveSQL += ",H404007 =  ''"
                    saveSQL += ",H404008 =  ''"
                    saveSQL += ",H404009 =  ''"
                    ' Zero literals for H4041 to H4043, mirroring the H3041 to H3043 block.
                    saveSQL += ",H404101 =  " & 0
                    saveSQL += ",H404102 =  " & 0
                    saveSQL += ",H404103 =  " & 0
                    saveSQL += ",H404104 =  " & 0
                    saveSQL += ",H404105 =  " & 0
                    saveSQL += ",H404106 =  " & 0
                    saveSQL += ",H404107 =  " & 0
                    saveSQL += ",H404108 =  " & 0
                    saveSQL += ",H404109 =  " & 0
                    saveSQL += ",H404201 =  " & 0
                    saveSQL += ",H404202 =  " & 0
                    saveSQL += ",H404203 =  " & 0
                    saveSQL += ",H404204 =  " & 0
                    saveSQL += ",H404205 =  " & 0
                    saveSQL += ",H404206 =  " & 0
                    saveSQL += ",H404207 =  " & 0
                    saveSQL += ",H404208 =  " & 0
                    saveSQL += ",H404209 =  " & 0
                    saveSQL += ",H404301 =  " & 0
                    saveSQL += ",H404302 =  " & 0
                    saveSQL += ",H404303 =  " & 0
                    saveSQL += ",H404304 =  " & 0
                    saveSQL += ",H404305 =  " & 0
                    saveSQL += ",H404306 =  " & 0
                    saveSQL += ",H404307 =  " & 0
                    saveSQL += ",H404308 =  " & 0
                    saveSQL += ",H404309 =  " & 0
                    ' H4044 is copied from the current row, just as H3044 is.
                    saveSQL += ",H404401 =  " & RS("tb1_H404401")
                    saveSQL += ",H404402 =  " & RS("tb1_H404402")
                    saveSQL += ",H404403 =  " & RS("tb1_H404403")
                    saveSQL += ",H404404 =  " & RS("tb1_H404404")
                    saveSQL += ",H404405 =  " & RS("tb1_H404405")
                    saveSQL += ",H404406 =  " & RS("tb1_H404406")
                    saveSQL += ",H404407 =  " & RS("tb1_H404407")
                    saveSQL += ",H404408 =  " & RS("tb1_H404408")
                    saveSQL += ",H404409 =  " & RS("tb1_H404409")
                    ' H4046 and H4047 are zeroed, mirroring H3046 and H3047.
                    saveSQL += ",H404601 =  " & 0
                    saveSQL += ",H404602 =  " & 0
                    saveSQL += ",H404603 =  " & 0
                    saveSQL += ",H404604 =  " & 0
                    saveSQL += ",H404605 =  " & 0
                    saveSQL += ",H404606 =  " & 0
                    saveSQL += ",H404607 =  " & 0
                    saveSQL += ",H404608 =  " & 0
                    saveSQL += ",H404609 =  " & 0
                    saveSQL += ",H404701 =  " & 0
                    saveSQL += ",H404702 =  " & 0
                    saveSQL += ",H404703 =  " & 0
                    saveSQL += ",H404704 =  " & 0
                    saveSQL += ",H404705 =  " & 0
                    saveSQL += ",H404706 =  " & 0
                    saveSQL += ",H404707 =  " & 0
                    saveSQL += ",H404708 =  " & 0
                    saveSQL += ",H404709 =  " & 0
                    ' H4048 and H4049 are copied back; these are the last of the kept groups.
                    saveSQL += ",H404801 =  " & RS("tb1_H404801")
                    saveSQL += ",H404802 =  " & RS("tb1_H404802")
                    saveSQL += ",H404803 =  " & RS("tb1_H404803")
                    saveSQL += ",H404804 =  " & RS("tb1_H404804")
                    saveSQL += ",H404805 =  " & RS("tb1_H404805")
                    saveSQL += ",H404806 =  " & RS("tb1_H404806")
                    saveSQL += ",H404807 =  " & RS("tb1_H404807")
                    saveSQL += ",H404808 =  " & RS("tb1_H404808")
                    saveSQL += ",H404809 =  " & RS("tb1_H404809")
                    ' The H4049 values are the last SET items; the WHERE clause that follows needs
                    ' no comma, so a column appended after this block must begin with one.
                    saveSQL += ",H404901 =  " & RS("tb1_H404901")
                    saveSQL += ",H404902 =  " & RS("tb1_H404902")
                    saveSQL += ",H404903 =  " & RS("tb1_H404903")
                    saveSQL += ",H404904 =  " & RS("tb1_H404904")
                    saveSQL += ",H404905 =  " & RS("tb1_H404905")
                    saveSQL += ",H404906 =  " & RS("tb1_H404906")
                    saveSQL += ",H404907 =  " & RS("tb1_H404907")
                    saveSQL += ",H404908 =  " & RS("tb1_H404908")
                    saveSQL += ",H404909 =  " & RS("tb1_H404909")
                    ' Targets the row that produced these values, using its PKSEQ. Worked case: a
                    ' row with PKSEQ 57, DIV 2 and H304401 = 12 yields a statement containing
                    ' ',DIV =  2', ',H300101 =  ''', ',H304401 =  12' and ending ' where PKSEQ =
                    ' 57;'.
                    saveSQL += " where PKSEQ = " & RS("tb1_PKSEQ") & ";"
                    ' Called once per row read, so a selection of N rows results in N separate
                    ' ExecuteSql calls, each finished before the next Read.
                    _database.ExecuteSql(saveSQL)
                End While
            End If

            ' Reached only after the loop ends without an exception, including the case where no
            ' row matched.
            ret = True
        Catch ex As Exception
            ' Wraps any failure: the method name is prefixed to the message and the original
            ' exception is kept as InnerException, so its type and stack trace stay available to
            ' the caller.
            Throw New Exception("H07更CL2 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, releasing the reader before the method returns or
            ' the wrapped exception propagates.
            If RS IsNot Nothing Then RS.Dispose()
        End Try

        ' Reached only after ret was set to True, because the Catch always throws.
        Return ret
    End Function


End Class
