' Recomputes summary columns of JISY07032 rows for the current FiscalYear and PrefectureNumber,
' one row at a time. J06031更52 reads the candidate rows through a reader from
' _database.ExecuteSql2. For each row it pulls further totals from JISY07012, JISY07022 and
' JISY07031 through Refer2 and combines them with values already stored on the row. It writes the
' results back with an UPDATE keyed on PKSEQ, sent through _database.ExecuteSql. gikbn1 decides
' whether only the row for InsurerNumber is processed or every insurer whose 保険者マスタ row has SEL =
' 1. FiscalYear, PrefectureNumber and InsurerNumber are spliced straight into the query text, so
' they must hold the intended values before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 is embedded as a literal in the WHERE clause. A value of 0 restricts the run to
    ''' InsurerNumber, 1 covers every insurer flagged SEL = 1 in 保険者マスタ, and any other value makes
    ''' both branches false so no rows match. The function returns True once every selected row has
    ''' been updated, including when none matched. Any error reaches the caller as an exception
    ''' rather than a False result.
    ''' </summary>
    Function J06031更52(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader that needs disposing.
        Dim odr As OdbcDataReader = Nothing
        ' Becomes True only after the whole loop finishes without an exception. The Catch always
        ' rethrows, so this initial False is never returned.
        Dim blnRtn As Boolean = False
        ' Accumulates the SELECT text that picks the rows to recompute.
        Dim str As String
        ' Reused for each row's UPDATE text. It is reassigned at the start of every iteration, so
        ' no SET clause carries over from the previous row.
        Dim VALUE0 As String

        str = "select "

#Region "更新行"
        '***** 更新行 ***********************
        str = str & " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO, TCD and HCD read back from these aliases form the condition of every Refer2
        ' lookup, and together with DIV they are repeated in the UPDATE's SET list.
        str = str & ",tb1.NENDO as tb1_NENDO"
        str = str & ",tb1.TUKI as tb1_TUKI"
        str = str & ",tb1.TCD as tb1_TCD"
        str = str & ",tb1.HCD as tb1_HCD"
        str = str & ",tb1.DIV as tb1_DIV"
        str = str & ",tb1.CHKKEY as tb1_CHKKEY"
        ' J3021 and J3031 are selected here, but the values written back to them are recomputed
        ' from JISY07012 and JISY07022, not taken from this row.
        str = str & ",tb1.J3021 as tb1_J3021"
        str = str & ",tb1.J3031 as tb1_J3031"
        str = str & ",tb1.J300101 as tb1_J300101"
        str = str & ",tb1.J300102 as tb1_J300102"
        str = str & ",tb1.J300103 as tb1_J300103"
        str = str & ",tb1.J300104 as tb1_J300104"
        str = str & ",tb1.J300105 as tb1_J300105"
        str = str & ",tb1.J300106 as tb1_J300106"
        str = str & ",tb1.J300107 as tb1_J300107"
        str = str & ",tb1.J300201 as tb1_J300201"
        str = str & ",tb1.J300202 as tb1_J300202"
        str = str & ",tb1.J300203 as tb1_J300203"
        str = str & ",tb1.J300204 as tb1_J300204"
        str = str & ",tb1.J300205 as tb1_J300205"
        str = str & ",tb1.J300206 as tb1_J300206"
        str = str & ",tb1.J300207 as tb1_J300207"
        str = str & ",tb1.J300301 as tb1_J300301"
        str = str & ",tb1.J300302 as tb1_J300302"
        str = str & ",tb1.J300303 as tb1_J300303"
        str = str & ",tb1.J300304 as tb1_J300304"
        str = str & ",tb1.J300305 as tb1_J300305"
        str = str & ",tb1.J300306 as tb1_J300306"
        str = str & ",tb1.J300307 as tb1_J300307"
        str = str & ",tb1.J300401 as tb1_J300401"
        str = str & ",tb1.J300402 as tb1_J300402"
        str = str & ",tb1.J300403 as tb1_J300403"
        str = str & ",tb1.J300404 as tb1_J300404"
        str = str & ",tb1.J300405 as tb1_J300405"
        str = str & ",tb1.J300406 as tb1_J300406"
        str = str & ",tb1.J300407 as tb1_J300407"
        ' Of the J304xxx groups, the loop reads J3041xx, J3042xx, J3045xx, J3047xx and J3048xx,
        ' each through suffixes 01 to 07.
        str = str & ",tb1.J304001 as tb1_J304001"
        str = str & ",tb1.J304002 as tb1_J304002"
        str = str & ",tb1.J304003 as tb1_J304003"
        str = str & ",tb1.J304004 as tb1_J304004"
        str = str & ",tb1.J304005 as tb1_J304005"
        str = str & ",tb1.J304006 as tb1_J304006"
        str = str & ",tb1.J304007 as tb1_J304007"
        str = str & ",tb1.J304101 as tb1_J304101"
        str = str & ",tb1.J304102 as tb1_J304102"
        str = str & ",tb1.J304103 as tb1_J304103"
        str = str & ",tb1.J304104 as tb1_J304104"
        str = str & ",tb1.J304105 as tb1_J304105"
        str = str & ",tb1.J304106 as tb1_J304106"
        str = str & ",tb1.J304107 as tb1_J304107"
        str = str & ",tb1.J304201 as tb1_J304201"
        str = str & ",tb1.J304202 as tb1_J304202"
        str = str & ",tb1.J304203 as tb1_J304203"
        str = str & ",tb1.J304204 as tb1_J304204"
        str = str & ",tb1.J304205 as tb1_J304205"
        str = str & ",tb1.J304206 as tb1_J304206"
        str = str & ",tb1.J304207 as tb1_J304207"
        str = str & ",tb1.J304701 as tb1_J304701"
        str = str & ",tb1.J304702 as tb1_J304702"
        str = str & ",tb1.J304703 as tb1_J304703"
        str = str & ",tb1.J304704 as tb1_J304704"
        str = str & ",tb1.J304705 as tb1_J304705"
        str = str & ",tb1.J304706 as tb1_J304706"
        str = str & ",tb1.J304707 as tb1_J304707"
        str = str & ",tb1.J304801 as tb1_J304801"
        str = str & ",tb1.J304802 as tb1_J304802"
        str = str & ",tb1.J304803 as tb1_J304803"
        str = str & ",tb1.J304804 as tb1_J304804"
        str = str & ",tb1.J304805 as tb1_J304805"
        str = str & ",tb1.J304806 as tb1_J304806"
        str = str & ",tb1.J304807 as tb1_J304807"
        str = str & ",tb1.J304401 as tb1_J304401"
        str = str & ",tb1.J304402 as tb1_J304402"
        str = str & ",tb1.J304403 as tb1_J304403"
        str = str & ",tb1.J304404 as tb1_J304404"
        str = str & ",tb1.J304405 as tb1_J304405"
        str = str & ",tb1.J304406 as tb1_J304406"
        str = str & ",tb1.J304407 as tb1_J304407"
        str = str & ",tb1.J304501 as tb1_J304501"
        str = str & ",tb1.J304502 as tb1_J304502"
        str = str & ",tb1.J304503 as tb1_J304503"
        str = str & ",tb1.J304504 as tb1_J304504"
        str = str & ",tb1.J304505 as tb1_J304505"
        str = str & ",tb1.J304506 as tb1_J304506"
        str = str & ",tb1.J304507 as tb1_J304507"
        ' J3201 to J3215 are the target columns for the 3-series sums. J3212, J3217 and J3218 are
        ' the only ones whose stored values feed the calculation, and they are written back as
        ' read.
        str = str & ",tb1.J3201 as tb1_J3201"
        str = str & ",tb1.J3202 as tb1_J3202"
        str = str & ",tb1.J3207 as tb1_J3207"
        str = str & ",tb1.J3208 as tb1_J3208"
        str = str & ",tb1.J3205 as tb1_J3205"
        str = str & ",tb1.J3211 as tb1_J3211"
        str = str & ",tb1.J3212 as tb1_J3212"
        str = str & ",tb1.J3217 as tb1_J3217"
        str = str & ",tb1.J3218 as tb1_J3218"
        str = str & ",tb1.J3215 as tb1_J3215"
        ' The J4 columns from here mirror the J3 columns, and the loop applies the same formulas
        ' to them.
        str = str & ",tb1.J4021 as tb1_J4021"
        str = str & ",tb1.J4031 as tb1_J4031"
        str = str & ",tb1.J400101 as tb1_J400101"
        str = str & ",tb1.J400102 as tb1_J400102"
        str = str & ",tb1.J400103 as tb1_J400103"
        str = str & ",tb1.J400104 as tb1_J400104"
        str = str & ",tb1.J400105 as tb1_J400105"
        str = str & ",tb1.J400106 as tb1_J400106"
        str = str & ",tb1.J400107 as tb1_J400107"
        str = str & ",tb1.J400201 as tb1_J400201"
        str = str & ",tb1.J400202 as tb1_J400202"
        str = str & ",tb1.J400203 as tb1_J400203"
        str = str & ",tb1.J400204 as tb1_J400204"
        str = str & ",tb1.J400205 as tb1_J400205"
        str = str & ",tb1.J400206 as tb1_J400206"
        str = str & ",tb1.J400207 as tb1_J400207"
        str = str & ",tb1.J400301 as tb1_J400301"
        str = str & ",tb1.J400302 as tb1_J400302"
        str = str & ",tb1.J400303 as tb1_J400303"
        str = str & ",tb1.J400304 as tb1_J400304"
        str = str & ",tb1.J400305 as tb1_J400305"
        str = str & ",tb1.J400306 as tb1_J400306"
        str = str & ",tb1.J400307 as tb1_J400307"
        str = str & ",tb1.J400401 as tb1_J400401"
        str = str & ",tb1.J400402 as tb1_J400402"
        str = str & ",tb1.J400403 as tb1_J400403"
        str = str & ",tb1.J400404 as tb1_J400404"
        str = str & ",tb1.J400405 as tb1_J400405"
        str = str & ",tb1.J400406 as tb1_J400406"
        str = str & ",tb1.J400407 as tb1_J400407"
        str = str & ",tb1.J404001 as tb1_J404001"
        str = str & ",tb1.J404002 as tb1_J404002"
        str = str & ",tb1.J404003 as tb1_J404003"
        str = str & ",tb1.J404004 as tb1_J404004"
        str = str & ",tb1.J404005 as tb1_J404005"
        str = str & ",tb1.J404006 as tb1_J404006"
        str = str & ",tb1.J404007 as tb1_J404007"
        str = str & ",tb1.J404101 as tb1_J404101"
        str = str & ",tb1.J404102 as tb1_J404102"
        str = str & ",tb1.J404103 as tb1_J404103"
        str = str & ",tb1.J404104 as tb1_J404104"
        str = str & ",tb1.J404105 as tb1_J404105"
        str = str & ",tb1.J404106 as tb1_J404106"
        str = str & ",tb1.J404107 as tb1_J404107"
        str = str & ",tb1.J404201 as tb1_J404201"
        str = str & ",tb1.J404202 as tb1_J404202"
        str = str & ",tb1.J404203 as tb1_J404203"
        str = str & ",tb1.J404204 as tb1_J404204"
        str = str & ",tb1.J404205 as tb1_J404205"
        str = str & ",tb1.J404206 as tb1_J404206"
        str = str & ",tb1.J404207 as tb1_J404207"
        str = str & ",tb1.J404701 as tb1_J404701"
        str = str & ",tb1.J404702 as tb1_J404702"
        str = str & ",tb1.J404703 as tb1_J404703"
        str = str & ",tb1.J404704 as tb1_J404704"
        str = str & ",tb1.J404705 as tb1_J404705"
        str = str & ",tb1.J404706 as tb1_J404706"
        str = str & ",tb1.J404707 as tb1_J404707"
        str = str & ",tb1.J404801 as tb1_J404801"
        str = str & ",tb1.J404802 as tb1_J404802"
        str = str & ",tb1.J404803 as tb1_J404803"
        str = str & ",tb1.J404804 as tb1_J404804"
        str = str & ",tb1.J404805 as tb1_J404805"
        str = str & ",tb1.J404806 as tb1_J404806"
        str = str & ",tb1.J404807 as tb1_J404807"
        str = str & ",tb1.J404401 as tb1_J404401"
        str = str & ",tb1.J404402 as tb1_J404402"
        str = str & ",tb1.J404403 as tb1_J404403"
        str = str & ",tb1.J404404 as tb1_J404404"
        str = str & ",tb1.J404405 as tb1_J404405"
        str = str & ",tb1.J404406 as tb1_J404406"
        str = str & ",tb1.J404407 as tb1_J404407"
        str = str & ",tb1.J404501 as tb1_J404501"
        str = str & ",tb1.J404502 as tb1_J404502"
        str = str & ",tb1.J404503 as tb1_J404503"
        str = str & ",tb1.J404504 as tb1_J404504"
        str = str & ",tb1.J404505 as tb1_J404505"
        str = str & ",tb1.J404506 as tb1_J404506"
        str = str & ",tb1.J404507 as tb1_J404507"
        str = str & ",tb1.J4201 as tb1_J4201"
        str = str & ",tb1.J4202 as tb1_J4202"
        str = str & ",tb1.J4207 as tb1_J4207"
        str = str & ",tb1.J4208 as tb1_J4208"
        str = str & ",tb1.J4205 as tb1_J4205"
        str = str & ",tb1.J4211 as tb1_J4211"
        str = str & ",tb1.J4212 as tb1_J4212"
        str = str & ",tb1.J4217 as tb1_J4217"
        str = str & ",tb1.J4218 as tb1_J4218"
        str = str & ",tb1.J4215 as tb1_J4215"
        ' J5211 to J5220 receive cross-series totals and three ratios. J1191 to J5191 receive sums
        ' of the same-named columns from JISY07012 and JISY07022.
        str = str & ",tb1.J5211 as tb1_J5211"
        str = str & ",tb1.J5212 as tb1_J5212"
        str = str & ",tb1.J5217 as tb1_J5217"
        str = str & ",tb1.J5219 as tb1_J5219"
        str = str & ",tb1.J5215 as tb1_J5215"
        str = str & ",tb1.J5213 as tb1_J5213"
        str = str & ",tb1.J5218 as tb1_J5218"
        str = str & ",tb1.J5220 as tb1_J5220"
        str = str & ",tb1.J1191 as tb1_J1191"
        str = str & ",tb1.J2191 as tb1_J2191"
        str = str & ",tb1.J3191 as tb1_J3191"
        str = str & ",tb1.J4191 as tb1_J4191"
        str = str & ",tb1.J5191 as tb1_J5191"
        ' Rows are read from and written back to the same table, JISY07032.
        str = str & " from JISY07032 as tb1"
        ' FiscalYear goes in quoted, while PrefectureNumber, InsurerNumber and gikbn1 go in
        ' unquoted. With gikbn1 = 0 and InsurerNumber = 350, only HCD 350 qualifies. With gikbn1 =
        ' 1, each HCD whose 保険者マスタ row for the same TCD and HCD has SEL = 1 qualifies. In both
        ' cases HCD must lie in 300 to 887 inclusive and DIV must equal 0, so InsurerNumber = 250
        ' with gikbn1 = 0 selects nothing.
        str = str & "  where tb1.NENDO = " & " '" & FiscalYear & "'" & " " & " and " &
                    " tb1.TCD = " & " " & PrefectureNumber.ToString & "" & " " & " and " &
                    " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0)" & " or " &
                    "( (select SEL from 保険者マスタ where " &
                    " TCD = tb1.TCD" & " " & " and " &
                    " HCD = tb1.HCD" &
                    ") " & " = 1" & " " & " and  " & " " & gikbn1.ToString & "= 1))" & " " & " and " &
                    " tb1.HCD between 300 and 887 " & " and " &
                    " tb1.DIV = 00 "

#End Region
        ' Everything from the query to the last UPDATE runs inside this block. Any failure is
        ' wrapped with the method name, and the reader is disposed on every path.
        Try

            ' The returned reader stays open for the whole loop, while each row's UPDATE is sent
            ' separately through ExecuteSql.
            odr = _database.ExecuteSql2(str)

            ' When no row qualifies, the loop is skipped and the method still reports success.
            If odr.HasRows Then
                ' Each iteration recomputes one JISY07032 row from its own values and from lookups
                ' keyed by that row's NENDO, TCD and HCD.
                While odr.Read

                    Dim strNOWNENDO As Date = odr("tb1_NENDO") '年度

                    ' The three JISY07031 lookups J0011, J0015 and J0024 are the denominators for
                    ' the J5213, J5218 and J5220 ratios further down. Each lookup condition quotes
                    ' the row's NENDO, leaves TCD and HCD unquoted, and fixes DIV at 00, matching
                    ' the outer filter.
                    Dim 計1対0被保険者数 As Decimal = Refer2("JISY07031", _
                               "J0011", _
                               "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                               "TCD" & " = " & odr("tb1_TCD") & " And " & _
                               "HCD" & " = " & odr("tb1_HCD") & " And " & _
                               "DIV" & " = " & "00", _
                               "")
                    ' J0015 is the divisor for J5218, so a 0 here makes J5218 come out as 0.
                    Dim 計1対1適用事業所数 As Decimal = Refer2("JISY07031", _
                                   "J0015", _
                                   "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & "00", _
                                   "")
                    ' J0024 is the divisor for J5220; when it is 0, the ratio is written as 0
                    ' instead of dividing.
                    Dim 計1対2適用単位数 As Decimal = Refer2("JISY07031", _
                                   "J0024", _
                                   "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & "00", _
                                   "")

                    ' Adds J3021 from JISY07012 and from JISY07022 for the row's key. For example,
                    ' 4 and 6 give 10, which is written to J3021 and also feeds J3211 and J3215
                    ' below.
                    Dim 計3対0仮入居計 As Decimal = Refer2("JISY07012", "J3021", _
                                  "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & "00", "") + _
                                  Refer2("JISY07022", "J3021", _
                                    "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                    "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                    "DIV" & " = " & "00", "")
                    ' J3031 is combined the same way and enters the same two sums as the J3021
                    ' total.
                    Dim 計3対1仮退所計 As Decimal = Refer2("JISY07012", "J3031", _
                                  "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & "00", "") + _
                                  Refer2("JISY07022", "J3031", _
                                    "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                    "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                    "DIV" & " = " & "00", "")

                    ' The seven J3041xx values are summed into 計3対4対11申請要介護1 and from there into
                    ' J3201 and J3211.
                    Dim 計3対4対1到達月_要支援1 As Decimal = odr("tb1_J304101")
                    Dim 計3対4対2到達月_要支援2 As Decimal = odr("tb1_J304102")
                    Dim 計3対4対3到達月_要介護1 As Decimal = odr("tb1_J304103")
                    Dim 計3対4対4到達月_要介護2 As Decimal = odr("tb1_J304104")
                    Dim 計3対4対5到達月_要介護3 As Decimal = odr("tb1_J304105")
                    Dim 計3対4対6到達月_要介護4 As Decimal = odr("tb1_J304106")
                    Dim 計3対4対7到達月_要介護5 As Decimal = odr("tb1_J304107")
                    ' The J3042xx values are written back unchanged and their seven-way sum goes
                    ' to J3202.
                    Dim 計3対4対8到達月_要支援チェック1 As Decimal = odr("tb1_J304201")
                    Dim 計3対4対8到達月_要支援チェック2 As Decimal = odr("tb1_J304202")
                    Dim 計3対4対8到達月_要支援チェック3 As Decimal = odr("tb1_J304203")
                    Dim 計3対4対8到達月_要支援チェック4 As Decimal = odr("tb1_J304204")
                    Dim 計3対4対8到達月_要支援チェック5 As Decimal = odr("tb1_J304205")
                    Dim 計3対4対8到達月_要支援チェック6 As Decimal = odr("tb1_J304206")
                    Dim 計3対4対8到達月_要支援チェック7 As Decimal = odr("tb1_J304207")
                    ' The J3047xx values are written back unchanged and their seven-way sum goes
                    ' to J3207.
                    Dim 計3対4対15年新規申請1 As Decimal = odr("tb1_J304701")
                    Dim 計3対4対15年新規申請2 As Decimal = odr("tb1_J304702")
                    Dim 計3対4対15年新規申請3 As Decimal = odr("tb1_J304703")
                    Dim 計3対4対15年新規申請4 As Decimal = odr("tb1_J304704")
                    Dim 計3対4対15年新規申請5 As Decimal = odr("tb1_J304705")
                    Dim 計3対4対15年新規申請6 As Decimal = odr("tb1_J304706")
                    Dim 計3対4対15年新規申請7 As Decimal = odr("tb1_J304707")
                    ' The J3048xx values are written back unchanged and their seven-way sum goes
                    ' to J3208.
                    Dim 計3対4対15年更新申請1 As Decimal = odr("tb1_J304801")
                    Dim 計3対4対15年更新申請2 As Decimal = odr("tb1_J304802")
                    Dim 計3対4対15年更新申請3 As Decimal = odr("tb1_J304803")
                    Dim 計3対4対15年更新申請4 As Decimal = odr("tb1_J304804")
                    Dim 計3対4対15年更新申請5 As Decimal = odr("tb1_J304805")
                    Dim 計3対4対15年更新申請6 As Decimal = odr("tb1_J304806")
                    Dim 計3対4対15年更新申請7 As Decimal = odr("tb1_J304807")
                    ' The J3045xx values are not written back individually. They only feed
                    ' 計3対4対11申請要介護2, which is used for J3205 and J3215.
                    Dim 計3対4対10年新規1 As Decimal = odr("tb1_J304501")
                    Dim 計3対4対10年新規2 As Decimal = odr("tb1_J304502")
                    Dim 計3対4対10年新規3 As Decimal = odr("tb1_J304503")
                    Dim 計3対4対10年新規4 As Decimal = odr("tb1_J304504")
                    Dim 計3対4対10年新規5 As Decimal = odr("tb1_J304505")
                    Dim 計3対4対10年新規6 As Decimal = odr("tb1_J304506")
                    Dim 計3対4対10年新規7 As Decimal = odr("tb1_J304507")

                    ' Sum of the seven J3041xx values. For example, 1, 2, 0, 3, 0, 0, 4 gives 10,
                    ' which is written to J3201.
                    Dim 計3対4対11申請要介護1 As Decimal = 計3対4対1到達月_要支援1 + 計3対4対2到達月_要支援2 + 計3対4対3到達月_要介護1 + 計3対4対4到達月_要介護2 + 計3対4対5到達月_要介護3 + 計3対4対6到達月_要介護4 + 計3対4対7到達月_要介護5
                    Dim 計3対4対11申請要介護2 As Decimal = 計3対4対10年新規1 + 計3対4対10年新規2 + 計3対4対10年新規3 + 計3対4対10年新規4 + 計3対4対10年新規5 + 計3対4対10年新規6 + 計3対4対10年新規7
                    ' Adds the two movement totals to the J3041xx sum. With a J3021 total of 10, a
                    ' J3031 total of 5 and the sum of 10 above, J3211 becomes 25, and the same
                    ' value is added into J5211.
                    Dim 計3対4対11申請要介護3 As Decimal = 計3対0仮入居計 + 計3対1仮退所計 + 計3対4対11申請要介護1
                    ' J3212, J3217 and J3218 are taken from the row as they are. They are written
                    ' back unchanged and also feed 計5対2合計, 計5対7合計 and 計5対9合計.
                    Dim 計3対4対11申請要介護4 As Decimal = odr("tb1_J3212")
                    Dim 計3対4対11申請要介護5 As Decimal = odr("tb1_J3217")
                    Dim 計3対4対11申請要介護6 As Decimal = odr("tb1_J3218")
                    ' Uses the same movement totals plus the J3045xx sum instead of the J3041xx
                    ' sum. The result goes to J3215 and into J5215.
                    Dim 計3対4対11申請要介護7 As Decimal = 計3対0仮入居計 + 計3対1仮退所計 + 計3対4対11申請要介護2

                    ' The 4-series block repeats the 3-series steps on J4021, J4031 and the
                    ' J404xxx groups, using the same formulas as the block above.
                    Dim 計4対0仮入居計 As Decimal = Refer2("JISY07012", "J4021", _
                                  "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & "00", "") + _
                                  Refer2("JISY07022", "J4021", _
                                    "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                    "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                    "DIV" & " = " & "00", "")
                    Dim 計4対1仮退所計 As Decimal = Refer2("JISY07012", "J4031", _
                                  "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                  "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                  "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                  "DIV" & " = " & "00", "") + _
                                  Refer2("JISY07022", "J4031", _
                                    "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                    "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                    "DIV" & " = " & "00", "")

                    ' The J4041xx values feed 計4対4対11申請要介護1, as the J3041xx values do for the
                    ' 3-series.
                    Dim 計4対4対1到達月_要支援1 As Decimal = odr("tb1_J404101")
                    Dim 計4対4対2到達月_要支援2 As Decimal = odr("tb1_J404102")
                    Dim 計4対4対3到達月_要介護1 As Decimal = odr("tb1_J404103")
                    Dim 計4対4対4到達月_要介護2 As Decimal = odr("tb1_J404104")
                    Dim 計4対4対5到達月_要介護3 As Decimal = odr("tb1_J404105")
                    Dim 計4対4対6到達月_要介護4 As Decimal = odr("tb1_J404106")
                    Dim 計4対4対7到達月_要介護5 As Decimal = odr("tb1_J404107")
                    ' The J4042xx, J4047xx and J4048xx values are written back unchanged and
                    ' summed into J4202, J4207 and J4208.
                    Dim 計4対4対8到達月_要支援チェック1 As Decimal = odr("tb1_J404201")
                    Dim 計4対4対8到達月_要支援チェック2 As Decimal = odr("tb1_J404202")
                    Dim 計4対4対8到達月_要支援チェック3 As Decimal = odr("tb1_J404203")
                    Dim 計4対4対8到達月_要支援チェック4 As Decimal = odr("tb1_J404204")
                    Dim 計4対4対8到達月_要支援チェック5 As Decimal = odr("tb1_J404205")
                    Dim 計4対4対8到達月_要支援チェック6 As Decimal = odr("tb1_J404206")
                    Dim 計4対4対8到達月_要支援チェック7 As Decimal = odr("tb1_J404207")
                    Dim 計4対4対15年新規申請1 As Decimal = odr("tb1_J404701")
                    Dim 計4対4対15年新規申請2 As Decimal = odr("tb1_J404702")
                    Dim 計4対4対15年新規申請3 As Decimal = odr("tb1_J404703")
                    Dim 計4対4対15年新規申請4 As Decimal = odr("tb1_J404704")
                    Dim 計4対4対15年新規申請5 As Decimal = odr("tb1_J404705")
                    Dim 計4対4対15年新規申請6 As Decimal = odr("tb1_J404706")
                    Dim 計4対4対15年新規申請7 As Decimal = odr("tb1_J404707")
                    Dim 計4対4対15年更新申請1 As Decimal = odr("tb1_J404801")
                    Dim 計4対4対15年更新申請2 As Decimal = odr("tb1_J404802")
                    Dim 計4対4対15年更新申請3 As Decimal = odr("tb1_J404803")
                    Dim 計4対4対15年更新申請4 As Decimal = odr("tb1_J404804")
                    Dim 計4対4対15年更新申請5 As Decimal = odr("tb1_J404805")
                    Dim 計4対4対15年更新申請6 As Decimal = odr("tb1_J404806")
                    Dim 計4対4対15年更新申請7 As Decimal = odr("tb1_J404807")
                    ' The J4045xx values only feed the seven-way sum used for J4205 and J4215.
                    Dim 計4対4対10年新規1 As Decimal = odr("tb1_J404501")
                    Dim 計4対4対10年新規2 As Decimal = odr("tb1_J404502")
                    Dim 計4対4対10年新規3 As Decimal = odr("tb1_J404503")
                    Dim 計4対4対10年新規4 As Decimal = odr("tb1_J404504")
                    Dim 計4対4対10年新規5 As Decimal = odr("tb1_J404505")
                    Dim 計4対4対10年新規6 As Decimal = odr("tb1_J404506")
                    Dim 計4対4対10年新規7 As Decimal = odr("tb1_J404507")

                    Dim 計4対4対11申請要介護1 As Decimal = 計4対4対1到達月_要支援1 + 計4対4対2到達月_要支援2 + 計4対4対3到達月_要介護1 + 計4対4対4到達月_要介護2 + 計4対4対5到達月_要介護3 + 計4対4対6到達月_要介護4 + 計4対4対7到達月_要介護5
                    Dim 計4対4対11申請要介護2 As Decimal = 計4対4対10年新規1 + 計4対4対10年新規2 + 計4対4対10年新規3 + 計4対4対10年新規4 + 計4対4対10年新規5 + 計4対4対10年新規6 + 計4対4対10年新規7
                    ' Movement totals J4021 and J4031 plus the J4041xx sum. The result is written
                    ' to J4211 and added into J5211.
                    Dim 計4対4対11申請要介護3 As Decimal = 計4対0仮入居計 + 計4対1仮退所計 + 計4対4対11申請要介護1
                    ' Read and written back unchanged, like J3212 to J3218. These values feed the
                    ' three 計5 totals.
                    Dim 計4対4対11申請要介護4 As Decimal = odr("tb1_J4212")
                    Dim 計4対4対11申請要介護5 As Decimal = odr("tb1_J4217")
                    Dim 計4対4対11申請要介護6 As Decimal = odr("tb1_J4218")
                    ' Movement totals plus the J4045xx sum. The result is written to J4215 and
                    ' added into J5215.
                    Dim 計4対4対11申請要介護7 As Decimal = 計4対0仮入居計 + 計4対1仮退所計 + 計4対4対11申請要介護2

                    ' Adds JISY07031's J1212+J2212 expression for the row's key to the row's J3212
                    ' and J4212. For example, 20 + 5 + 7 = 32, which is written to J5212 and used
                    ' as the numerator of J5213.
                    Dim 計5対2合計 As Decimal = Refer2("JISY07031", _
                                   "J1212+J2212", _
                                   "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & "00", _
                                   "") + 計3対4対11申請要介護4 + 計4対4対11申請要介護4
                    ' Same pattern with J1217+J2217, J3217 and J4217. The result is written to
                    ' J5217 and divided by the J0015 lookup for J5218.
                    Dim 計5対7合計 As Decimal = Refer2("JISY07031", _
                                   "J1217+J2217", _
                                   "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & "00", _
                                   "") + 計3対4対11申請要介護5 + 計4対4対11申請要介護5
                    ' Same pattern with J1218+J2218, J3218 and J4218. The result is written to
                    ' J5219 and divided by the J0024 lookup for J5220.
                    Dim 計5対9合計 As Decimal = Refer2("JISY07031", _
                                    "J1218+J2218", _
                                    "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                    "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                    "DIV" & " = " & "00", _
                                    "") + 計3対4対11申請要介護6 + 計4対4対11申請要介護6

                    ' The UPDATE text is rebuilt from scratch for each row.
                    VALUE0 = "UPDATE JISY07032 SET "

                    ' NENDO, TCD, HCD and DIV are set to the values just read from the same row,
                    ' so they keep their values. NENDO is appended in quotes and the numeric
                    ' values unquoted.
                    VALUE0 = VALUE0 & " NENDO = " & " '" & odr("tb1_NENDO") & "'"
                    VALUE0 = VALUE0 & ",TCD = " & " " & odr("tb1_TCD")
                    VALUE0 = VALUE0 & ",HCD = " & " " & odr("tb1_HCD")
                    VALUE0 = VALUE0 & ",DIV = " & " " & odr("tb1_DIV")
                    ' CHKKEY is the only text column copied back, with single quotes doubled. For
                    ' example, a value a'b is written as 'a''b'.
                    VALUE0 = VALUE0 & ",CHKKEY = " & " '" & odr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The recomputed movement totals replace the row's stored J3021 and J3031.
                    VALUE0 = VALUE0 & ",J3021 = " & " " & 計3対0仮入居計
                    VALUE0 = VALUE0 & ",J3031 = " & " " & 計3対1仮退所計
                    VALUE0 = VALUE0 & ",J304201 = " & " " & 計3対4対8到達月_要支援チェック1
                    VALUE0 = VALUE0 & ",J304202 = " & " " & 計3対4対8到達月_要支援チェック2
                    VALUE0 = VALUE0 & ",J304203 = " & " " & 計3対4対8到達月_要支援チェック3
                    VALUE0 = VALUE0 & ",J304204 = " & " " & 計3対4対8到達月_要支援チェック4
                    VALUE0 = VALUE0 & ",J304205 = " & " " & 計3対4対8到達月_要支援チェック5
                    VALUE0 = VALUE0 & ",J304206 = " & " " & 計3対4対8到達月_要支援チェック6
                    VALUE0 = VALUE0 & ",J304207 = " & " " & 計3対4対8到達月_要支援チェック7
                    VALUE0 = VALUE0 & ",J304701 = " & " " & 計3対4対15年新規申請1
                    VALUE0 = VALUE0 & ",J304702 = " & " " & 計3対4対15年新規申請2
                    VALUE0 = VALUE0 & ",J304703 = " & " " & 計3対4対15年新規申請3
                    VALUE0 = VALUE0 & ",J304704 = " & " " & 計3対4対15年新規申請4
                    VALUE0 = VALUE0 & ",J304705 = " & " " & 計3対4対15年新規申請5
                    VALUE0 = VALUE0 & ",J304706 = " & " " & 計3対4対15年新規申請6
                    VALUE0 = VALUE0 & ",J304707 = " & " " & 計3対4対15年新規申請7
                    VALUE0 = VALUE0 & ",J304801 = " & " " & 計3対4対15年更新申請1
                    VALUE0 = VALUE0 & ",J304802 = " & " " & 計3対4対15年更新申請2
                    VALUE0 = VALUE0 & ",J304803 = " & " " & 計3対4対15年更新申請3
                    VALUE0 = VALUE0 & ",J304804 = " & " " & 計3対4対15年更新申請4
                    VALUE0 = VALUE0 & ",J304805 = " & " " & 計3対4対15年更新申請5
                    VALUE0 = VALUE0 & ",J304806 = " & " " & 計3対4対15年更新申請6
                    VALUE0 = VALUE0 & ",J304807 = " & " " & 計3対4対15年更新申請7
                    ' J3201 gets the J3041xx sum computed above.
                    VALUE0 = VALUE0 & ",J3201 = " & " " & 計3対4対11申請要介護1
                    ' Because + binds tighter than & in Visual Basic, the seven values are added
                    ' before the text is appended. Values 1, 1, 0, 0, 0, 0, 2 append a total of 4.
                    ' J3207 and J3208 below rely on the same order.
                    VALUE0 = VALUE0 & ",J3202 = " & " " & 計3対4対8到達月_要支援チェック1 + 計3対4対8到達月_要支援チェック2 + 計3対4対8到達月_要支援チェック3 + 計3対4対8到達月_要支援チェック4 + 計3対4対8到達月_要支援チェック5 + 計3対4対8到達月_要支援チェック6 + 計3対4対8到達月_要支援チェック7
                    VALUE0 = VALUE0 & ",J3207 = " & " " & 計3対4対15年新規申請1 + 計3対4対15年新規申請2 + 計3対4対15年新規申請3 + 計3対4対15年新規申請4 + 計3対4対15年新規申請5 + 計3対4対15年新規申請6 + 計3対4対15年新規申請7
                    VALUE0 = VALUE0 & ",J3208 = " & " " & 計3対4対15年更新申請1 + 計3対4対15年更新申請2 + 計3対4対15年更新申請3 + 計3対4対15年更新申請4 + 計3対4対15年更新申請5 + 計3対4対15年更新申請6 + 計3対4対15年更新申請7
                    VALUE0 = VALUE0 & ",J3205 = " & " " & 計3対4対11申請要介護2
                    VALUE0 = VALUE0 & ",J3211 = " & " " & 計3対4対11申請要介護3
                    VALUE0 = VALUE0 & ",J3212 = " & " " & 計3対4対11申請要介護4
                    VALUE0 = VALUE0 & ",J3217 = " & " " & 計3対4対11申請要介護5
                    VALUE0 = VALUE0 & ",J3218 = " & " " & 計3対4対11申請要介護6
                    VALUE0 = VALUE0 & ",J3215 = " & " " & 計3対4対11申請要介護7
                    ' The 4-series columns are filled in the same order and from the same formulas
                    ' as J3021 to J3215 above.
                    VALUE0 = VALUE0 & ",J4021 = " & " " & 計4対0仮入居計
                    VALUE0 = VALUE0 & ",J4031 = " & " " & 計4対1仮退所計
                    VALUE0 = VALUE0 & ",J404201 = " & " " & 計4対4対8到達月_要支援チェック1
                    VALUE0 = VALUE0 & ",J404202 = " & " " & 計4対4対8到達月_要支援チェック2
                    VALUE0 = VALUE0 & ",J404203 = " & " " & 計4対4対8到達月_要支援チェック3
                    VALUE0 = VALUE0 & ",J404204 = " & " " & 計4対4対8到達月_要支援チェック4
                    VALUE0 = VALUE0 & ",J404205 = " & " " & 計4対4対8到達月_要支援チェック5
                    VALUE0 = VALUE0 & ",J404206 = " & " " & 計4対4対8到達月_要支援チェック6
                    VALUE0 = VALUE0 & ",J404207 = " & " " & 計4対4対8到達月_要支援チェック7
                    VALUE0 = VALUE0 & ",J404701 = " & " " & 計4対4対15年新規申請1
                    VALUE0 = VALUE0 & ",J404702 = " & " " & 計4対4対15年新規申請2
                    VALUE0 = VALUE0 & ",J404703 = " & " " & 計4対4対15年新規申請3
                    VALUE0 = VALUE0 & ",J404704 = " & " " & 計4対4対15年新規申請4
                    VALUE0 = VALUE0 & ",J404705 = " & " " & 計4対4対15年新規申請5
                    VALUE0 = VALUE0 & ",J404706 = " & " " & 計4対4対15年新規申請6
                    VALUE0 = VALUE0 & ",J404707 = " & " " & 計4対4対15年新規申請7
                    VALUE0 = VALUE0 & ",J404801 = " & " " & 計4対4対15年更新申請1
                    VALUE0 = VALUE0 & ",J404802 = " & " " & 計4対4対15年更新申請2
                    VALUE0 = VALUE0 & ",J404803 = " & " " & 計4対4対15年更新申請3
                    VALUE0 = VALUE0 & ",J404804 = " & " " & 計4対4対15年更新申請4
                    VALUE0 = VALUE0 & ",J404805 = " & " " & 計4対4対15年更新申請5
                    VALUE0 = VALUE0 & ",J404806 = " & " " & 計4対4対15年更新申請6
                    VALUE0 = VALUE0 & ",J404807 = " & " " & 計4対4対15年更新申請7
                    ' J4201 to J4215 take the 4-series sums computed above, in the same layout as
                    ' J3201 to J3215.
                    VALUE0 = VALUE0 & ",J4201 = " & " " & 計4対4対11申請要介護1
                    VALUE0 = VALUE0 & ",J4202 = " & " " & 計4対4対8到達月_要支援チェック1 + 計4対4対8到達月_要支援チェック2 + 計4対4対8到達月_要支援チェック3 + 計4対4対8到達月_要支援チェック4 + 計4対4対8到達月_要支援チェック5 + 計4対4対8到達月_要支援チェック6 + 計4対4対8到達月_要支援チェック7
                    VALUE0 = VALUE0 & ",J4207 = " & " " & 計4対4対15年新規申請1 + 計4対4対15年新規申請2 + 計4対4対15年新規申請3 + 計4対4対15年新規申請4 + 計4対4対15年新規申請5 + 計4対4対15年新規申請6 + 計4対4対15年新規申請7
                    VALUE0 = VALUE0 & ",J4208 = " & " " & 計4対4対15年更新申請1 + 計4対4対15年更新申請2 + 計4対4対15年更新申請3 + 計4対4対15年更新申請4 + 計4対4対15年更新申請5 + 計4対4対15年更新申請6 + 計4対4対15年更新申請7
                    VALUE0 = VALUE0 & ",J4205 = " & " " & 計4対4対11申請要介護2
                    VALUE0 = VALUE0 & ",J4211 = " & " " & 計4対4対11申請要介護3
                    VALUE0 = VALUE0 & ",J4212 = " & " " & 計4対4対11申請要介護4
                    VALUE0 = VALUE0 & ",J4217 = " & " " & 計4対4対11申請要介護5
                    VALUE0 = VALUE0 & ",J4218 = " & " " & 計4対4対11申請要介護6
                    VALUE0 = VALUE0 & ",J4215 = " & " " & 計4対4対11申請要介護7
                    ' J5211 combines the J1211+J2211 expression from JISY07031 with the J3211 and
                    ' J4211 values computed for this row. The additions happen before the result
                    ' is appended.
                    VALUE0 = VALUE0 & ",J5211 = " & " " & Refer2("JISY07031", _
                                   "J1211+J2211", _
                                   "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & "00", _
                                   "") + 計3対4対11申請要介護3 + 計4対4対11申請要介護3
                    ' J5212, J5217 and J5219 reuse the totals computed earlier, because the ratios
                    ' below divide those same numbers.
                    VALUE0 = VALUE0 & ",J5212 = " & " " & 計5対2合計
                    VALUE0 = VALUE0 & ",J5217 = " & " " & 計5対7合計
                    VALUE0 = VALUE0 & ",J5219 = " & " " & 計5対9合計
                    ' J5215 follows the J5211 pattern, using J1215+J2215 and the J3215 and J4215
                    ' values.
                    VALUE0 = VALUE0 & ",J5215 = " & " " & Refer2("JISY07031", _
                                   "J1215+J2215", _
                                   "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                   "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                   "DIV" & " = " & "00", _
                                   "") + 計3対4対11申請要介護7 + 計4対4対11申請要介護7
                    ' Each ratio is written as 0 when its JISY07031 denominator is 0, which avoids
                    ' a Decimal division by zero. Otherwise the quotient goes to _common.Round
                    ' with 3 and enmRoundType.ROUND_DOWN. For example, 計5対2合計 = 10 and J0011 = 3
                    ' pass 3.333... to Round.
                    VALUE0 = VALUE0 & ",J5213 = " & " " & If(計1対0被保険者数 = 0, 0D, _common.Round(計5対2合計 / 計1対0被保険者数, 3, enmRoundType.ROUND_DOWN))
                    ' J5218 divides 計5対7合計 by the J0015 lookup under the same zero rule.
                    VALUE0 = VALUE0 & ",J5218 = " & " " & If(計1対1適用事業所数 = 0, 0D, _common.Round(計5対7合計 / 計1対1適用事業所数, 3, enmRoundType.ROUND_DOWN))
                    ' J5220 divides 計5対9合計 by the J0024 lookup under the same zero rule.
                    VALUE0 = VALUE0 & ",J5220 = " & " " & If(計1対2適用単位数 = 0, 0D, _common.Round(計5対9合計 / 計1対2適用単位数, 3, enmRoundType.ROUND_DOWN))
                    ' J1191 through J5191 each add the same-named column from JISY07012 and
                    ' JISY07022 for the row's key, in the same way as the J3021 and J4021 totals.
                    VALUE0 = VALUE0 & ",J1191 = " & " " & Refer2("JISY07012", "J1191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "") + _
                                         Refer2("JISY07022", "J1191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "")
                    VALUE0 = VALUE0 & ",J2191 = " & " " & Refer2("JISY07012", "J2191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "") + _
                                         Refer2("JISY07022", "J2191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "")
                    VALUE0 = VALUE0 & ",J3191 = " & " " & Refer2("JISY07012", "J3191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "") + _
                                         Refer2("JISY07022", "J3191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "")
                    VALUE0 = VALUE0 & ",J4191 = " & " " & Refer2("JISY07012", "J4191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "") + _
                                         Refer2("JISY07022", "J4191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "")
                    VALUE0 = VALUE0 & ",J5191 = " & " " & Refer2("JISY07012", "J5191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "") + _
                                         Refer2("JISY07022", "J5191", _
                                         "NENDO = " & "'" & odr("tb1_NENDO") & "'" & " And " & _
                                         "TCD" & " = " & odr("tb1_TCD") & " And " & _
                                         "HCD" & " = " & odr("tb1_HCD") & " And " & _
                                         "DIV" & " = " & "00", "")

                    ' PKSEQ from the current row targets exactly the row being recomputed, and the
                    ' statement ends with a semicolon.
                    VALUE0 = VALUE0 & " where PKSEQ = " & odr("tb1_PKSEQ") & ";"

                    ' The UPDATE runs before the next Read, while the reader over JISY07032 is
                    ' still open.
                    _database.ExecuteSql(VALUE0)
                End While
            End If

            ' Reached only after every selected row has been processed.
            blnRtn = True
        Catch ex As Exception

            ' Prefixes the message with the method name and keeps the original exception as
            ' InnerException for the caller.
            Throw New Exception("J06031更52 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or failed. odr is still Nothing if
            ' ExecuteSql2 threw before returning.
            If odr IsNot Nothing Then odr.Dispose()
        End Try

        ' Assigning to the function name sets the return value.
        J06031更52 = blnRtn
    End Function

End Class
