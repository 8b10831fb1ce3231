' Clears one fiscal year's rows of JISY07032 for a single prefecture, either for one insurer or
' for every insurer flagged in 保険者マスタ. The method selects the matching rows through
' _database.ExecuteSql2. For each row read, it sends one UPDATE through _database.ExecuteSql,
' keyed on that row's PKSEQ. The UPDATE blanks the text columns and zeroes some numeric columns.
' It writes back the key columns and the J3042xx, J3047xx, J3048xx, J4042xx, J4047xx and J4048xx
' groups with the values just read, so those columns keep their values. The filter comes from the
' class's FiscalYear, PrefectureNumber and InsurerNumber together with the gikbn1 argument.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the filter. 0 keeps only rows whose HCD equals InsurerNumber. 1 keeps rows
    ''' whose insurer master entry for the same TCD and HCD has SEL = 1. Any other value, for
    ''' example 2, makes both "2 = 0" and "2 = 1" false. The select then returns nothing, no row is
    ''' updated, and the method still returns True.
    ''' </summary>
    Public Function J06032更CL2(gikbn1 As Integer) As Boolean

        ' The reader is declared outside the Try and starts as Nothing. The Finally block can then
        ' dispose it, and it can tell when ExecuteSql2 failed before any reader existed.
        Dim Rs As OdbcDataReader = Nothing

        ' Every failure below is rethrown, so a caller sees either True or an exception. This
        ' False is only the value held until the loop has finished.
        J06032更CL2 = False

        ' Each column is aliased with a tb1_ prefix, and the update loop reads fields by those
        ' aliases. A column renamed here must be renamed in the matching Rs(...) lookup too, or
        ' the lookup fails at run time.
        Dim sqlstr As String = "select "
        sqlstr += " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr += ",tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TUKI as tb1_TUKI"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.DIV as tb1_DIV"
        sqlstr += ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr += ",tb1.J300101 as tb1_J300101"
        sqlstr += ",tb1.J300102 as tb1_J300102"
        sqlstr += ",tb1.J300103 as tb1_J300103"
        sqlstr += ",tb1.J300104 as tb1_J300104"
        sqlstr += ",tb1.J300105 as tb1_J300105"
        sqlstr += ",tb1.J300106 as tb1_J300106"
        sqlstr += ",tb1.J300107 as tb1_J300107"
        sqlstr += ",tb1.J300201 as tb1_J300201"
        sqlstr += ",tb1.J300202 as tb1_J300202"
        sqlstr += ",tb1.J300203 as tb1_J300203"
        sqlstr += ",tb1.J300204 as tb1_J300204"
        sqlstr += ",tb1.J300205 as tb1_J300205"
        sqlstr += ",tb1.J300206 as tb1_J300206"
        sqlstr += ",tb1.J300207 as tb1_J300207"
        sqlstr += ",tb1.J300301 as tb1_J300301"
        sqlstr += ",tb1.J300302 as tb1_J300302"
        sqlstr += ",tb1.J300303 as tb1_J300303"
        sqlstr += ",tb1.J300304 as tb1_J300304"
        sqlstr += ",tb1.J300305 as tb1_J300305"
        sqlstr += ",tb1.J300306 as tb1_J300306"
        sqlstr += ",tb1.J300307 as tb1_J300307"
        sqlstr += ",tb1.J300401 as tb1_J300401"
        sqlstr += ",tb1.J300402 as tb1_J300402"
        sqlstr += ",tb1.J300403 as tb1_J300403"
        sqlstr += ",tb1.J300404 as tb1_J300404"
        sqlstr += ",tb1.J300405 as tb1_J300405"
        sqlstr += ",tb1.J300406 as tb1_J300406"
        sqlstr += ",tb1.J300407 as tb1_J300407"
        sqlstr += ",tb1.J304001 as tb1_J304001"
        sqlstr += ",tb1.J304002 as tb1_J304002"
        sqlstr += ",tb1.J304003 as tb1_J304003"
        sqlstr += ",tb1.J304004 as tb1_J304004"
        sqlstr += ",tb1.J304005 as tb1_J304005"
        sqlstr += ",tb1.J304006 as tb1_J304006"
        sqlstr += ",tb1.J304007 as tb1_J304007"
        sqlstr += ",tb1.J304101 as tb1_J304101"
        sqlstr += ",tb1.J304102 as tb1_J304102"
        sqlstr += ",tb1.J304103 as tb1_J304103"
        sqlstr += ",tb1.J304104 as tb1_J304104"
        sqlstr += ",tb1.J304105 as tb1_J304105"
        sqlstr += ",tb1.J304106 as tb1_J304106"
        sqlstr += ",tb1.J304107 as tb1_J304107"
        sqlstr += ",tb1.J304201 as tb1_J304201"
        sqlstr += ",tb1.J304202 as tb1_J304202"
        sqlstr += ",tb1.J304203 as tb1_J304203"
        sqlstr += ",tb1.J304204 as tb1_J304204"
        sqlstr += ",tb1.J304205 as tb1_J304205"
        sqlstr += ",tb1.J304206 as tb1_J304206"
        sqlstr += ",tb1.J304207 as tb1_J304207"
        sqlstr += ",tb1.J304701 as tb1_J304701"
        sqlstr += ",tb1.J304702 as tb1_J304702"
        sqlstr += ",tb1.J304703 as tb1_J304703"
        sqlstr += ",tb1.J304704 as tb1_J304704"
        sqlstr += ",tb1.J304705 as tb1_J304705"
        sqlstr += ",tb1.J304706 as tb1_J304706"
        sqlstr += ",tb1.J304707 as tb1_J304707"
        sqlstr += ",tb1.J304801 as tb1_J304801"
        sqlstr += ",tb1.J304802 as tb1_J304802"
        sqlstr += ",tb1.J304803 as tb1_J304803"
        sqlstr += ",tb1.J304804 as tb1_J304804"
        sqlstr += ",tb1.J304805 as tb1_J304805"
        sqlstr += ",tb1.J304806 as tb1_J304806"
        sqlstr += ",tb1.J304807 as tb1_J304807"
        sqlstr += ",tb1.J304401 as tb1_J304401"
        sqlstr += ",tb1.J304402 as tb1_J304402"
        sqlstr += ",tb1.J304403 as tb1_J304403"
        sqlstr += ",tb1.J304404 as tb1_J304404"
        sqlstr += ",tb1.J304405 as tb1_J304405"
        sqlstr += ",tb1.J304406 as tb1_J304406"
        sqlstr += ",tb1.J304407 as tb1_J304407"
        sqlstr += ",tb1.J304501 as tb1_J304501"
        sqlstr += ",tb1.J304502 as tb1_J304502"
        sqlstr += ",tb1.J304503 as tb1_J304503"
        sqlstr += ",tb1.J304504 as tb1_J304504"
        sqlstr += ",tb1.J304505 as tb1_J304505"
        sqlstr += ",tb1.J304506 as tb1_J304506"
        sqlstr += ",tb1.J304507 as tb1_J304507"
        sqlstr += ",tb1.J400101 as tb1_J400101"
        sqlstr += ",tb1.J400102 as tb1_J400102"
        sqlstr += ",tb1.J400103 as tb1_J400103"
        sqlstr += ",tb1.J400104 as tb1_J400104"
        sqlstr += ",tb1.J400105 as tb1_J400105"
        sqlstr += ",tb1.J400106 as tb1_J400106"
        sqlstr += ",tb1.J400107 as tb1_J400107"
        sqlstr += ",tb1.J400201 as tb1_J400201"
        sqlstr += ",tb1.J400202 as tb1_J400202"
        sqlstr += ",tb1.J400203 as tb1_J400203"
        sqlstr += ",tb1.J400204 as tb1_J400204"
        sqlstr += ",tb1.J400205 as tb1_J400205"
        sqlstr += ",tb1.J400206 as tb1_J400206"
        sqlstr += ",tb1.J400207 as tb1_J400207"
        sqlstr += ",tb1.J400301 as tb1_J400301"
        sqlstr += ",tb1.J400302 as tb1_J400302"
        sqlstr += ",tb1.J400303 as tb1_J400303"
        sqlstr += ",tb1.J400304 as tb1_J400304"
        sqlstr += ",tb1.J400305 as tb1_J400305"
        sqlstr += ",tb1.J400306 as tb1_J400306"
        sqlstr += ",tb1.J400307 as tb1_J400307"
        sqlstr += ",tb1.J400401 as tb1_J400401"
        sqlstr += ",tb1.J400402 as tb1_J400402"
        sqlstr += ",tb1.J400403 as tb1_J400403"
        sqlstr += ",tb1.J400404 as tb1_J400404"
        sqlstr += ",tb1.J400405 as tb1_J400405"
        sqlstr += ",tb1.J400406 as tb1_J400406"
        sqlstr += ",tb1.J400407 as tb1_J400407"
        sqlstr += ",tb1.J404001 as tb1_J404001"
        sqlstr += ",tb1.J404002 as tb1_J404002"
        sqlstr += ",tb1.J404003 as tb1_J404003"
        sqlstr += ",tb1.J404004 as tb1_J404004"
        sqlstr += ",tb1.J404005 as tb1_J404005"
        sqlstr += ",tb1.J404006 as tb1_J404006"
        sqlstr += ",tb1.J404007 as tb1_J404007"
        sqlstr += ",tb1.J404101 as tb1_J404101"
        sqlstr += ",tb1.J404102 as tb1_J404102"
        sqlstr += ",tb1.J404103 as tb1_J404103"
        sqlstr += ",tb1.J404104 as tb1_J404104"
        sqlstr += ",tb1.J404105 as tb1_J404105"
        sqlstr += ",tb1.J404106 as tb1_J404106"
        sqlstr += ",tb1.J404107 as tb1_J404107"
        sqlstr += ",tb1.J404201 as tb1_J404201"
        sqlstr += ",tb1.J404202 as tb1_J404202"
        sqlstr += ",tb1.J404203 as tb1_J404203"
        sqlstr += ",tb1.J404204 as tb1_J404204"
        sqlstr += ",tb1.J404205 as tb1_J404205"
        sqlstr += ",tb1.J404206 as tb1_J404206"
        sqlstr += ",tb1.J404207 as tb1_J404207"
        sqlstr += ",tb1.J404701 as tb1_J404701"
        sqlstr += ",tb1.J404702 as tb1_J404702"
        sqlstr += ",tb1.J404703 as tb1_J404703"
        sqlstr += ",tb1.J404704 as tb1_J404704"
        sqlstr += ",tb1.J404705 as tb1_J404705"
        sqlstr += ",tb1.J404706 as tb1_J404706"
        sqlstr += ",tb1.J404707 as tb1_J404707"
        sqlstr += ",tb1.J404801 as tb1_J404801"
        sqlstr += ",tb1.J404802 as tb1_J404802"
        sqlstr += ",tb1.J404803 as tb1_J404803"
        sqlstr += ",tb1.J404804 as tb1_J404804"
        sqlstr += ",tb1.J404805 as tb1_J404805"
        sqlstr += ",tb1.J404806 as tb1_J404806"
        sqlstr += ",tb1.J404807 as tb1_J404807"
        sqlstr += ",tb1.J404401 as tb1_J404401"
        sqlstr += ",tb1.J404402 as tb1_J404402"
        sqlstr += ",tb1.J404403 as tb1_J404403"
        sqlstr += ",tb1.J404404 as tb1_J404404"
        sqlstr += ",tb1.J404405 as tb1_J404405"
        sqlstr += ",tb1.J404406 as tb1_J404406"
        sqlstr += ",tb1.J404407 as tb1_J404407"
        sqlstr += ",tb1.J404501 as tb1_J404501"
        sqlstr += ",tb1.J404502 as tb1_J404502"
        sqlstr += ",tb1.J404503 as tb1_J404503"
        sqlstr += ",tb1.J404504 as tb1_J404504"
        sqlstr += ",tb1.J404505 as tb1_J404505"
        sqlstr += ",tb1.J404506 as tb1_J404506"
        sqlstr += ",tb1.J404507 as tb1_J404507"
        ' Only the J304x and J404x columns that appear in the UPDATE through Rs(...) depend on
        ' what this select returns. The other selected columns are overwritten with constants.
        sqlstr += " from JISY07032 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as unquoted
        ' numbers. gikbn1 is pasted in as a literal, so the database evaluates "0 = 0" or "1 = 1"
        ' as a constant to switch between the two branches. Example: with gikbn1 = 0 and
        ' InsurerNumber = 312, the first branch reads "tb1.HCD = 312 and 0 = 0", which keeps only
        ' HCD 312, and the second branch ends with "0 = 1", which is false. With gikbn1 = 1, a row
        ' whose master entry is missing gives a NULL comparison and is dropped. The HCD range 300
        ' to 887 is inclusive and applies in both modes, so an InsurerNumber outside it selects
        ' nothing.
        sqlstr += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & " " & " and  tb1.HCD between 300 and 887 " & " and  tb1.DIV = 01 "

        Try

            ' ExecuteSql2 returns the open reader that the loop walks. The reader stays open while
            ' the per-row updates run.
            Rs = _database.ExecuteSql2(sqlstr)

            ' An empty result skips the loop entirely and still counts as success.
            If Rs.HasRows Then

                ' Read moves to the next row and returns False after the last one, which ends the
                ' loop.
                Do Until Not Rs.Read

                    ' A complete SET list is rebuilt for every row. NENDO, TCD, HCD and DIV are
                    ' assigned their own values, so the key columns are rewritten unchanged. NENDO
                    ' is wrapped in quotes as text, while TCD, HCD and DIV are emitted bare.
                    Dim sqlstr1b As String = "UPDATE JISY07032 SET "

                    sqlstr1b += " NENDO =  '" & Rs("tb1_NENDO") & "'"
                    sqlstr1b += ",TCD =  " & Rs("tb1_TCD")
                    sqlstr1b += ",HCD =  " & Rs("tb1_HCD")
                    sqlstr1b += ",DIV =  " & Rs("tb1_DIV")
                    ' CHKKEY has each single quote doubled so that the value stays one valid SQL
                    ' string literal. For example, ab'c becomes 'ab''c'. The other read values are
                    ' pasted in without any escaping.
                    sqlstr1b += ",CHKKEY =  '" & Rs("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J3001xx through J3004xx groups and J30400x are set to empty strings.
                    ' Their selected values are not used.
                    sqlstr1b += ",J300101 =  ''"
                    sqlstr1b += ",J300102 =  ''"
                    sqlstr1b += ",J300103 =  ''"
                    sqlstr1b += ",J300104 =  ''"
                    sqlstr1b += ",J300105 =  ''"
                    sqlstr1b += ",J300106 =  ''"
                    sqlstr1b += ",J300107 =  ''"
                    sqlstr1b += ",J300201 =  ''"
                    sqlstr1b += ",J300202 =  ''"
                    sqlstr1b += ",J300203 =  ''"
                    sqlstr1b += ",J300204 =  ''"
                    sqlstr1b += ",J300205 =  ''"
                    sqlstr1b += ",J300206 =  ''"
                    sqlstr1b += ",J300207 =  ''"
                    sqlstr1b += ",J300301 =  ''"
                    sqlstr1b += ",J300302 =  ''"
                    sqlstr1b += ",J300303 =  ''"
                    sqlstr1b += ",J300304 =  ''"
                    sqlstr1b += ",J300305 =  ''"
                    sqlstr1b += ",J300306 =  ''"
                    sqlstr1b += ",J300307 =  ''"
                    sqlstr1b += ",J300401 =  ''"
                    sqlstr1b += ",J300402 =  ''"
                    sqlstr1b += ",J300403 =  ''"
                    sqlstr1b += ",J300404 =  ''"
                    sqlstr1b += ",J300405 =  ''"
                    sqlstr1b += ",J300406 =  ''"
                    sqlstr1b += ",J300407 =  ''"
                    sqlstr1b += ",J304001 =  ''"
                    sqlstr1b += ",J304002 =  ''"
                    sqlstr1b += ",J304003 =  ''"
                    sqlstr1b += ",J304004 =  ''"
                    sqlstr1b += ",J304005 =  ''"
                    sqlstr1b += ",J304006 =  ''"
                    sqlstr1b += ",J304007 =  ''"
                    ' J30410x is set to numeric zero, not to an empty string.
                    sqlstr1b += ",J304101 =  " & 0
                    sqlstr1b += ",J304102 =  " & 0
                    sqlstr1b += ",J304103 =  " & 0
                    sqlstr1b += ",J304104 =  " & 0
                    sqlstr1b += ",J304105 =  " & 0
                    sqlstr1b += ",J304106 =  " & 0
                    sqlstr1b += ",J304107 =  " & 0
                    ' These three groups are written back with the values just read, so they keep
                    ' their contents. A DBNull value concatenates as empty text in VB. That leaves
                    ' nothing after the equals sign, the statement fails, and the method throws.
                    sqlstr1b += ",J304201 =  " & Rs("tb1_J304201")
                    sqlstr1b += ",J304202 =  " & Rs("tb1_J304202")
                    sqlstr1b += ",J304203 =  " & Rs("tb1_J304203")
                    sqlstr1b += ",J304204 =  " & Rs("tb1_J304204")
                    sqlstr1b += ",J304205 =  " & Rs("tb1_J304205")
                    sqlstr1b += ",J304206 =  " & Rs("tb1_J304206")
                    sqlstr1b += ",J304207 =  " & Rs("tb1_J304207")
                    sqlstr1b += ",J304701 =  " & Rs("tb1_J304701")
                    sqlstr1b += ",J304702 =  " & Rs("tb1_J304702")
                    sqlstr1b += ",J304703 =  " & Rs("tb1_J304703")
                    sqlstr1b += ",J304704 =  " & Rs("tb1_J304704")
                    sqlstr1b += ",J304705 =  " & Rs("tb1_J304705")
                    sqlstr1b += ",J304706 =  " & Rs("tb1_J304706")
                    sqlstr1b += ",J304707 =  " & Rs("tb1_J304707")
                    sqlstr1b += ",J304801 =  " & Rs("tb1_J304801")
                    sqlstr1b += ",J304802 =  " & Rs("tb1_J304802")
                    sqlstr1b += ",J304803 =  " & Rs("tb1_J304803")
                    sqlstr1b += ",J304804 =  " & Rs("tb1_J304804")
                    sqlstr1b += ",J304805 =  " & Rs("tb1_J304805")
                    sqlstr1b += ",J304806 =  " & Rs("tb1_J304806")
                    sqlstr1b += ",J304807 =  " & Rs("tb1_J304807")
                    ' J3044xx and J3045xx are zeroed like J30410x, giving fourteen numeric columns
                    ' reset for this block.
                    sqlstr1b += ",J304401 =  " & 0
                    sqlstr1b += ",J304402 =  " & 0
                    sqlstr1b += ",J304403 =  " & 0
                    sqlstr1b += ",J304404 =  " & 0
                    sqlstr1b += ",J304405 =  " & 0
                    sqlstr1b += ",J304406 =  " & 0
                    sqlstr1b += ",J304407 =  " & 0
                    sqlstr1b += ",J304501 =  " & 0
                    sqlstr1b += ",J304502 =  " & 0
                    sqlstr1b += ",J304503 =  " & 0
                    sqlstr1b += ",J304504 =  " & 0
                    sqlstr1b += ",J304505 =  " & 0
                    sqlstr1b += ",J304506 =  " & 0
                    sqlstr1b += ",J304507 =  " & 0
                    ' The J4 block repeats the J3 pattern column for column. J400xxx and J4040xx
                    ' become empty strings, and J4041xx is zeroed. J4042xx, J4047xx and J4048xx
                    ' are written back, and J4044xx and J4045xx are zeroed. Any change to one
                    ' block usually has to be mirrored in the other.
                    sqlstr1b += ",J400101 =  ''"
                    sqlstr1b += ",J400102 =  ''"
                    sqlstr1b += ",J400103 =  ''"
                    sqlstr1b += ",J400104 =  ''"
                    sqlstr1b += ",J400105 =  ''"
                    sqlstr1b += ",J400106 =  ''"
                    sqlstr1b += ",J400107 =  ''"
                    sqlstr1b += ",J400201 =  ''"
                    sqlstr1b += ",J400202 =  ''"
                    sqlstr1b += ",J400203 =  ''"
                    sqlstr1b += ",J400204 =  ''"
                    sqlstr1b += ",J400205 =  ''"
                    sqlstr1b += ",J400206 =  ''"
                    sqlstr1b += ",J400207 =  ''"
                    sqlstr1b += ",J400301 =  ''"
                    sqlstr1b += ",J400302 =  ''"
                    sqlstr1b += ",J400303 =  ''"
                    sqlstr1b += ",J400304 =  ''"
                    sqlstr1b += ",J400305 =  ''"
                    sqlstr1b += ",J400306 =  ''"
                    sqlstr1b += ",J400307 =  ''"
                    sqlstr1b += ",J400401 =  ''"
                    sqlstr1b += ",J400402 =  ''"
                    sqlstr1b += ",J400403 =  ''"
                    sqlstr1b += ",J400404 =  ''"
                    sqlstr1b += ",J400405 =  ''"
                    sqlstr1b += ",J400406 =  ''"
                    sqlstr1b += ",J400407 =  ''"
                    sqlstr1b += ",J404001 =  ''"
                    sqlstr1b += ",J404002 =  ''"
                    sqlstr1b += ",J404003 =  ''"
                    sqlstr1b += ",J404004 =  ''"
                    sqlstr1b += ",J404005 =  ''"
                    sqlstr1b += ",J404006 =  ''"
                    sqlstr1b += ",J404007 =  ''"
                    ' J4041xx is zeroed, matching J30410x above.
                    sqlstr1b += ",J404101 =  " & 0
                    sqlstr1b += ",J404102 =  " & 0
                    sqlstr1b += ",J404103 =  " & 0
                    sqlstr1b += ",J404104 =  " & 0
                    sqlstr1b += ",J404105 =  " & 0
                    sqlstr1b += ",J404106 =  " & 0
                    sqlstr1b += ",J404107 =  " & 0
                    ' These are written back unchanged, with the same DBNull behaviour as the J3
                    ' groups.
                    sqlstr1b += ",J404201 =  " & Rs("tb1_J404201")
                    sqlstr1b += ",J404202 =  " & Rs("tb1_J404202")
                    sqlstr1b += ",J404203 =  " & Rs("tb1_J404203")
                    sqlstr1b += ",J404204 =  " & Rs("tb1_J404204")
                    sqlstr1b += ",J404205 =  " & Rs("tb1_J404205")
                    sqlstr1b += ",J404206 =  " & Rs("tb1_J404206")
                    sqlstr1b += ",J404207 =  " & Rs("tb1_J404207")
                    sqlstr1b += ",J404701 =  " & Rs("tb1_J404701")
                    sqlstr1b += ",J404702 =  " & Rs("tb1_J404702")
                    sqlstr1b += ",J404703 =  " & Rs("tb1_J404703")
                    sqlstr1b += ",J404704 =  " & Rs("tb1_J404704")
                    sqlstr1b += ",J404705 =  " & Rs("tb1_J404705")
                    sqlstr1b += ",J404706 =  " & Rs("tb1_J404706")
                    sqlstr1b += ",J404707 =  " & Rs("tb1_J404707")
                    sqlstr1b += ",J404801 =  " & Rs("tb1_J404801")
                    sqlstr1b += ",J404802 =  " & Rs("tb1_J404802")
                    sqlstr1b += ",J404803 =  " & Rs("tb1_J404803")
                    sqlstr1b += ",J404804 =  " & Rs("tb1_J404804")
                    sqlstr1b += ",J404805 =  " & Rs("tb1_J404805")
                    sqlstr1b += ",J404806 =  " & Rs("tb1_J404806")
                    sqlstr1b += ",J404807 =  " & Rs("tb1_J404807")
                    ' J4044xx and J4045xx are zeroed, matching J3044xx and J3045xx.
                    sqlstr1b += ",J404401 =  " & 0
                    sqlstr1b += ",J404402 =  " & 0
                    sqlstr1b += ",J404403 =  " & 0
                    sqlstr1b += ",J404404 =  " & 0
                    sqlstr1b += ",J404405 =  " & 0
                    sqlstr1b += ",J404406 =  " & 0
                    sqlstr1b += ",J404407 =  " & 0
                    sqlstr1b += ",J404501 =  " & 0
                    sqlstr1b += ",J404502 =  " & 0
                    sqlstr1b += ",J404503 =  " & 0
                    sqlstr1b += ",J404504 =  " & 0
                    sqlstr1b += ",J404505 =  " & 0
                    sqlstr1b += ",J404506 =  " & 0
                    sqlstr1b += ",J404507 =  " & 0

                    ' PKSEQ comes from the row currently under the reader, so each statement is
                    ' meant to touch only the row just read. The statement ends with a semicolon.
                    sqlstr1b += " where PKSEQ = " & Rs("tb1_PKSEQ") & ";"

                    ' One UPDATE is sent per row read, so the number of statements equals the
                    ' number of selected rows. Any exception from it leaves the loop and goes to
                    ' the Catch.
                    _database.ExecuteSql(sqlstr1b)

                Loop
            End If

            ' This is reached only after every selected row has been updated without an exception,
            ' or when no rows matched.
            J06032更CL2 = True

        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which update step
            ' failed. The original exception is kept as InnerException for its stack trace.
            Throw New Exception("J06032更CL2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers the
            ' case where ExecuteSql2 threw before a reader was assigned.
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try

        ' The function returns the value last assigned to its name. On this path that is always
        ' True, because every error path leaves through the Throw.
        Exit Function

    End Function

End Class
