Option Explicit On

Partial Public Class ClsKousinJ

    '*******************************************************************************************
    '   機能：基本情報の共通部品を更新する
    ' 　引数：(IN)  gikbn1 int       :0=保険者入力 1=取り込み処理
    '   戻値：True=更新成功、False=更新失敗
    '*******************************************************************************************
    Public Function J06001更CL2(ByVal gikbn1 As Integer) As Boolean

        ' tdr stays open for the whole loop, so each UPDATE below is sent through
        ' _database.ExecuteSql while this reader is still positioned on the row it came from. The
        ' Finally block is the only place it is released.
        Dim tdr As Odbc.OdbcDataReader = Nothing
        ' False is only the starting value. Any exception is rethrown, so callers get True or an
        ' exception, never False.
        J06001更CL2 = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values by alias, not by
        ' column name. The loop reads only tb1_PKSEQ, so that alias must keep its exact spelling
        ' or the row lookup in the UPDATE's where clause fails.
        Dim strSQL As String
        'SQL文の編集
        strSQL = "select "
        ' PKSEQ is the only value taken from the reader. It becomes the sole condition of each
        ' row's UPDATE.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO, TCD, HCD and DIV are the columns the where clause below filters on. NENDO is
        ' compared with FiscalYear as a quoted text literal, while TCD and HCD are compared
        ' unquoted with the numeric PrefectureNumber and InsurerNumber.
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J3 columns come in groups of nine with suffixes 01 to 09, e.g. J300101 through
        ' J300109, then J300201. The groups J3001 to J3004 selected here are all set to '' by the
        ' UPDATE below.
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300108 as tb1_J300108"
        strSQL += ",tb1.J300109 as tb1_J300109"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300208 as tb1_J300208"
        strSQL += ",tb1.J300209 as tb1_J300209"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300308 as tb1_J300308"
        strSQL += ",tb1.J300309 as tb1_J300309"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J300408 as tb1_J300408"
        strSQL += ",tb1.J300409 as tb1_J300409"
        ' The J3040 group is set to '' in the UPDATE, like J3001 to J3004.
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        strSQL += ",tb1.J304008 as tb1_J304008"
        strSQL += ",tb1.J304009 as tb1_J304009"
        ' The J3041 group is set to 0 in the UPDATE.
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304108 as tb1_J304108"
        strSQL += ",tb1.J304109 as tb1_J304109"
        ' The J3042 group is read here, but the UPDATE below does not list it, so its values stay
        ' as they are.
        strSQL += ",tb1.J304201 as tb1_J304201"
        strSQL += ",tb1.J304202 as tb1_J304202"
        strSQL += ",tb1.J304203 as tb1_J304203"
        strSQL += ",tb1.J304204 as tb1_J304204"
        strSQL += ",tb1.J304205 as tb1_J304205"
        strSQL += ",tb1.J304206 as tb1_J304206"
        strSQL += ",tb1.J304207 as tb1_J304207"
        strSQL += ",tb1.J304208 as tb1_J304208"
        strSQL += ",tb1.J304209 as tb1_J304209"
        ' The J3047 group is also absent from the UPDATE's SET list and keeps its stored values.
        strSQL += ",tb1.J304701 as tb1_J304701"
        strSQL += ",tb1.J304702 as tb1_J304702"
        strSQL += ",tb1.J304703 as tb1_J304703"
        strSQL += ",tb1.J304704 as tb1_J304704"
        strSQL += ",tb1.J304705 as tb1_J304705"
        strSQL += ",tb1.J304706 as tb1_J304706"
        strSQL += ",tb1.J304707 as tb1_J304707"
        strSQL += ",tb1.J304708 as tb1_J304708"
        strSQL += ",tb1.J304709 as tb1_J304709"
        ' The J3048 group is likewise left unchanged by the UPDATE.
        strSQL += ",tb1.J304801 as tb1_J304801"
        strSQL += ",tb1.J304802 as tb1_J304802"
        strSQL += ",tb1.J304803 as tb1_J304803"
        strSQL += ",tb1.J304804 as tb1_J304804"
        strSQL += ",tb1.J304805 as tb1_J304805"
        strSQL += ",tb1.J304806 as tb1_J304806"
        strSQL += ",tb1.J304807 as tb1_J304807"
        strSQL += ",tb1.J304808 as tb1_J304808"
        strSQL += ",tb1.J304809 as tb1_J304809"
        ' The J3044 group appears after J3047 and J3048 in this select list. In the UPDATE it
        ' follows J3041 directly and is set to 0.
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304408 as tb1_J304408"
        strSQL += ",tb1.J304409 as tb1_J304409"
        ' The J3045 group is the last J3 group here and the last numeric J3 group set to 0 in the
        ' UPDATE.
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J304508 as tb1_J304508"
        strSQL += ",tb1.J304509 as tb1_J304509"
        ' The J4 block repeats the J3 block column for column, with 4 in place of 3. Adding a
        ' group to one block usually means adding the matching group to the other and to the
        ' UPDATE's SET list.
        strSQL += ",tb1.J400101 as tb1_J400101"
        strSQL += ",tb1.J400102 as tb1_J400102"
        strSQL += ",tb1.J400103 as tb1_J400103"
        strSQL += ",tb1.J400104 as tb1_J400104"
        strSQL += ",tb1.J400105 as tb1_J400105"
        strSQL += ",tb1.J400106 as tb1_J400106"
        strSQL += ",tb1.J400107 as tb1_J400107"
        strSQL += ",tb1.J400108 as tb1_J400108"
        strSQL += ",tb1.J400109 as tb1_J400109"
        strSQL += ",tb1.J400201 as tb1_J400201"
        strSQL += ",tb1.J400202 as tb1_J400202"
        strSQL += ",tb1.J400203 as tb1_J400203"
        strSQL += ",tb1.J400204 as tb1_J400204"
        strSQL += ",tb1.J400205 as tb1_J400205"
        strSQL += ",tb1.J400206 as tb1_J400206"
        strSQL += ",tb1.J400207 as tb1_J400207"
        strSQL += ",tb1.J400208 as tb1_J400208"
        strSQL += ",tb1.J400209 as tb1_J400209"
        strSQL += ",tb1.J400301 as tb1_J400301"
        strSQL += ",tb1.J400302 as tb1_J400302"
        strSQL += ",tb1.J400303 as tb1_J400303"
        strSQL += ",tb1.J400304 as tb1_J400304"
        strSQL += ",tb1.J400305 as tb1_J400305"
        strSQL += ",tb1.J400306 as tb1_J400306"
        strSQL += ",tb1.J400307 as tb1_J400307"
        strSQL += ",tb1.J400308 as tb1_J400308"
        strSQL += ",tb1.J400309 as tb1_J400309"
        strSQL += ",tb1.J400401 as tb1_J400401"
        strSQL += ",tb1.J400402 as tb1_J400402"
        strSQL += ",tb1.J400403 as tb1_J400403"
        strSQL += ",tb1.J400404 as tb1_J400404"
        strSQL += ",tb1.J400405 as tb1_J400405"
        strSQL += ",tb1.J400406 as tb1_J400406"
        strSQL += ",tb1.J400407 as tb1_J400407"
        strSQL += ",tb1.J400408 as tb1_J400408"
        strSQL += ",tb1.J400409 as tb1_J400409"
        strSQL += ",tb1.J404001 as tb1_J404001"
        strSQL += ",tb1.J404002 as tb1_J404002"
        strSQL += ",tb1.J404003 as tb1_J404003"
        strSQL += ",tb1.J404004 as tb1_J404004"
        strSQL += ",tb1.J404005 as tb1_J404005"
        strSQL += ",tb1.J404006 as tb1_J404006"
        strSQL += ",tb1.J404007 as tb1_J404007"
        strSQL += ",tb1.J404008 as tb1_J404008"
        strSQL += ",tb1.J404009 as tb1_J404009"
        strSQL += ",tb1.J404101 as tb1_J404101"
        strSQL += ",tb1.J404102 as tb1_J404102"
        strSQL += ",tb1.J404103 as tb1_J404103"
        strSQL += ",tb1.J404104 as tb1_J404104"
        strSQL += ",tb1.J404105 as tb1_J404105"
        strSQL += ",tb1.J404106 as tb1_J404106"
        strSQL += ",tb1.J404107 as tb1_J404107"
        strSQL += ",tb1.J404108 as tb1_J404108"
        strSQL += ",tb1.J404109 as tb1_J404109"
        ' As with J3042, the J4042, J4047 and J4048 groups are selected but not changed by the
        ' UPDATE.
        strSQL += ",tb1.J404201 as tb1_J404201"
        strSQL += ",tb1.J404202 as tb1_J404202"
        strSQL += ",tb1.J404203 as tb1_J404203"
        strSQL += ",tb1.J404204 as tb1_J404204"
        strSQL += ",tb1.J404205 as tb1_J404205"
        strSQL += ",tb1.J404206 as tb1_J404206"
        strSQL += ",tb1.J404207 as tb1_J404207"
        strSQL += ",tb1.J404208 as tb1_J404208"
        strSQL += ",tb1.J404209 as tb1_J404209"
        strSQL += ",tb1.J404701 as tb1_J404701"
        strSQL += ",tb1.J404702 as tb1_J404702"
        strSQL += ",tb1.J404703 as tb1_J404703"
        strSQL += ",tb1.J404704 as tb1_J404704"
        strSQL += ",tb1.J404705 as tb1_J404705"
        strSQL += ",tb1.J404706 as tb1_J404706"
        strSQL += ",tb1.J404707 as tb1_J404707"
        strSQL += ",tb1.J404708 as tb1_J404708"
        strSQL += ",tb1.J404709 as tb1_J404709"
        strSQL += ",tb1.J404801 as tb1_J404801"
        strSQL += ",tb1.J404802 as tb1_J404802"
        strSQL += ",tb1.J404803 as tb1_J404803"
        strSQL += ",tb1.J404804 as tb1_J404804"
        strSQL += ",tb1.J404805 as tb1_J404805"
        strSQL += ",tb1.J404806 as tb1_J404806"
        strSQL += ",tb1.J404807 as tb1_J404807"
        strSQL += ",tb1.J404808 as tb1_J404808"
        strSQL += ",tb1.J404809 as tb1_J404809"
        strSQL += ",tb1.J404401 as tb1_J404401"
        strSQL += ",tb1.J404402 as tb1_J404402"
        strSQL += ",tb1.J404403 as tb1_J404403"
        strSQL += ",tb1.J404404 as tb1_J404404"
        strSQL += ",tb1.J404405 as tb1_J404405"
        strSQL += ",tb1.J404406 as tb1_J404406"
        strSQL += ",tb1.J404407 as tb1_J404407"
        strSQL += ",tb1.J404408 as tb1_J404408"
        strSQL += ",tb1.J404409 as tb1_J404409"
        strSQL += ",tb1.J404501 as tb1_J404501"
        strSQL += ",tb1.J404502 as tb1_J404502"
        strSQL += ",tb1.J404503 as tb1_J404503"
        strSQL += ",tb1.J404504 as tb1_J404504"
        strSQL += ",tb1.J404505 as tb1_J404505"
        strSQL += ",tb1.J404506 as tb1_J404506"
        strSQL += ",tb1.J404507 as tb1_J404507"
        strSQL += ",tb1.J404508 as tb1_J404508"
        strSQL += ",tb1.J404509 as tb1_J404509"
        ' The where clause is appended with & rather than +=. The effect is the same string
        ' concatenation.
        strSQL += " from JISY07002 as tb1"

        ' gikbn1 = 0 selects only rows whose HCD equals InsurerNumber. gikbn1 = 1 ignores
        ' InsurerNumber and selects every HCD whose 保険者マスタ row has SEL = 1. Any other value
        ' matches no row, so nothing changes and the method still returns True.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  " & _
                "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or (" & _
                " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)" & _
                "  = 1  and   " & gikbn1.ToString & "= 1))" & "  and  tb1.HCD between 001 and 299  and  tb1.DIV = 00 "
        ' Example: FiscalYear "2020", PrefectureNumber 13, InsurerNumber 5, gikbn1 0 gives
        ' "tb1.NENDO = '2020' and tb1.TCD = 13 and ((tb1.HCD = 5 and 0 = 0) or (... = 1 and 0=
        ' 1))", so only HCD 5 passes. With gikbn1 1, an HCD with no 保険者マスタ row yields NULL from
        ' the subquery, NULL = 1 is not true, and that row is skipped. The range 001 to 299 is
        ' numeric, so HCD 0 and HCD 300 or higher are never selected, and DIV = 00 keeps only rows
        ' whose DIV is 0.
        Try
            'SQL文の実行
            tdr = _database.ExecuteSql2(strSQL)

            ' strUPDATE is reassigned from its "UPDATE JISY07002 SET " prefix at the top of each
            ' iteration, so no text carries over from one row's statement to the next.
            Dim strUPDATE As String
            ' With no matching rows, no UPDATE is issued and the method returns True.
            If tdr.HasRows = True Then
                ' Read advances one row per call and returns False after the last one, ending the
                ' loop. The SET list changes none of NENDO, TCD, HCD or DIV, so a second call
                ' selects the same rows and writes the same values again.
                Do Until tdr.Read = False
                    ' Each selected row gets its own UPDATE, sent as soon as it is read. This
                    ' method opens no transaction of its own, so rows handled before an exception
                    ' keep their new values.
                    strUPDATE = "UPDATE JISY07002 SET "
                    ' Columns set to '' receive a quoted text literal. The J3041, J3044 and J3045
                    ' groups below receive an unquoted 0. A column moved between the two lists
                    ' must take the literal that fits its type.
                    strUPDATE = strUPDATE & " J300101 = " + "''"

                    ' J300101 has no leading comma and every later item starts with one. A column
                    ' inserted before J300101 must carry its own trailing comma, or J300101 must
                    ' gain a leading one.
                    strUPDATE = strUPDATE & ",J300102 = " + "''"

                    strUPDATE = strUPDATE & ",J300103 = " + "''"

                    strUPDATE = strUPDATE & ",J300104 = " + "''"

                    strUPDATE = strUPDATE & ",J300105 = " + "''"

                    strUPDATE = strUPDATE & ",J300106 = " + "''"

                    strUPDATE = strUPDATE & ",J300107 = " + "''"

                    strUPDATE = strUPDATE & ",J300108 = " + "''"

                    strUPDATE = strUPDATE & ",J300109 = " + "''"

                    strUPDATE = strUPDATE & ",J300201 = " + "''"

                    strUPDATE = strUPDATE & ",J300202 = " + "''"

                    strUPDATE = strUPDATE & ",J300203 = " + "''"

                    strUPDATE = strUPDATE & ",J300204 = " + "''"

                    strUPDATE = strUPDATE & ",J300205 = " + "''"

                    strUPDATE = strUPDATE & ",J300206 = " + "''"

                    strUPDATE = strUPDATE & ",J300207 = " + "''"

                    strUPDATE = strUPDATE & ",J300208 = " + "''"

                    strUPDATE = strUPDATE & ",J300209 = " + "''"

                    strUPDATE = strUPDATE & ",J300301 = " + "''"

                    strUPDATE = strUPDATE & ",J300302 = " + "''"

                    strUPDATE = strUPDATE & ",J300303 = " + "''"

                    strUPDATE = strUPDATE & ",J300304 = " + "''"

                    strUPDATE = strUPDATE & ",J300305 = " + "''"

                    strUPDATE = strUPDATE & ",J300306 = " + "''"

                    strUPDATE = strUPDATE & ",J300307 = " + "''"

                    strUPDATE = strUPDATE & ",J300308 = " + "''"

                    strUPDATE = strUPDATE & ",J300309 = " + "''"

                    strUPDATE = strUPDATE & ",J300401 = " + "''"

                    strUPDATE = strUPDATE & ",J300402 = " + "''"

                    strUPDATE = strUPDATE & ",J300403 = " + "''"

                    strUPDATE = strUPDATE & ",J300404 = " + "''"

                    strUPDATE = strUPDATE & ",J300405 = " + "''"

                    strUPDATE = strUPDATE & ",J300406 = " + "''"

                    strUPDATE = strUPDATE & ",J300407 = " + "''"

                    strUPDATE = strUPDATE & ",J300408 = " + "''"

                    strUPDATE = strUPDATE & ",J300409 = " + "''"

                    strUPDATE = strUPDATE & ",J304001 = " + "''"

                    strUPDATE = strUPDATE & ",J304002 = " + "''"

                    strUPDATE = strUPDATE & ",J304003 = " + "''"

                    strUPDATE = strUPDATE & ",J304004 = " + "''"

                    strUPDATE = strUPDATE & ",J304005 = " + "''"

                    strUPDATE = strUPDATE & ",J304006 = " + "''"

                    strUPDATE = strUPDATE & ",J304007 = " + "''"

                    strUPDATE = strUPDATE & ",J304008 = " + "''"

                    strUPDATE = strUPDATE & ",J304009 = " + "''"

                    ' Concatenating the Integer 0 turns it into the text "0", so the SQL gets a
                    ' bare numeric literal. The double space after = has no effect on the
                    ' statement.
                    strUPDATE = strUPDATE & ",J304101 =  " & 0

                    strUPDATE = strUPDATE & ",J304102 =  " & 0

                    strUPDATE = strUPDATE & ",J304103 =  " & 0

                    strUPDATE = strUPDATE & ",J304104 =  " & 0

                    strUPDATE = strUPDATE & ",J304105 =  " & 0

                    strUPDATE = strUPDATE & ",J304106 =  " & 0

                    strUPDATE = strUPDATE & ",J304107 =  " & 0

                    strUPDATE = strUPDATE & ",J304108 =  " & 0

                    strUPDATE = strUPDATE & ",J304109 =  " & 0

                    ' The SET list jumps from J3041 straight to J3044. The J3042, J3047 and J3048
                    ' groups read by the select are skipped here.
                    strUPDATE = strUPDATE & ",J304401 =  " & 0

                    strUPDATE = strUPDATE & ",J304402 =  " & 0

                    strUPDATE = strUPDATE & ",J304403 =  " & 0

                    strUPDATE = strUPDATE & ",J304404 =  " & 0

                    strUPDATE = strUPDATE & ",J304405 =  " & 0

                    strUPDATE = strUPDATE & ",J304406 =  " & 0

                    strUPDATE = strUPDATE & ",J304407 =  " & 0

                    strUPDATE = strUPDATE & ",J304408 =  " & 0

                    strUPDATE = strUPDATE & ",J304409 =  " & 0

                    ' The J3045 group ends the J3 part of the statement. The J4 items that follow
                    ' start with a comma, so the list stays continuous.
                    strUPDATE = strUPDATE & ",J304501 =  " & 0

                    strUPDATE = strUPDATE & ",J304502 =  " & 0

                    strUPDATE = strUPDATE & ",J304503 =  " & 0

                    strUPDATE = strUPDATE & ",J304504 =  " & 0

                    strUPDATE = strUPDATE & ",J304505 =  " & 0

                    strUPDATE = strUPDATE & ",J304506 =  " & 0

                    strUPDATE = strUPDATE & ",J304507 =  " & 0

                    strUPDATE = strUPDATE & ",J304508 =  " & 0

                    strUPDATE = strUPDATE & ",J304509 =  " & 0

                    ' The J4 groups follow the same split as the J3 groups: J4001 to J4004 and
                    ' J4040 are blanked, and J4041, J4044 and J4045 are zeroed.
                    strUPDATE = strUPDATE & ",J400101 = " + "''"

                    strUPDATE = strUPDATE & ",J400102 = " + "''"

                    strUPDATE = strUPDATE & ",J400103 = " + "''"

                    strUPDATE = strUPDATE & ",J400104 = " + "''"

                    strUPDATE = strUPDATE & ",J400105 = " + "''"

                    strUPDATE = strUPDATE & ",J400106 = " + "''"

                    strUPDATE = strUPDATE & ",J400107 = " + "''"

                    strUPDATE = strUPDATE & ",J400108 = " + "''"

                    strUPDATE = strUPDATE & ",J400109 = " + "''"

                    strUPDATE = strUPDATE & ",J400201 = " + "''"

                    strUPDATE = strUPDATE & ",J400202 = " + "''"

                    strUPDATE = strUPDATE & ",J400203 = " + "''"

                    strUPDATE = strUPDATE & ",J400204 = " + "''"

                    strUPDATE = strUPDATE & ",J400205 = " + "''"

                    strUPDATE = strUPDATE & ",J400206 = " + "''"

                    strUPDATE = strUPDATE & ",J400207 = " + "''"

                    strUPDATE = strUPDATE & ",J400208 = " + "''"

                    strUPDATE = strUPDATE & ",J400209 = " + "''"

                    strUPDATE = strUPDATE & ",J400301 = " + "''"

                    strUPDATE = strUPDATE & ",J400302 = " + "''"

                    strUPDATE = strUPDATE & ",J400303 = " + "''"

                    strUPDATE = strUPDATE & ",J400304 = " + "''"

                    strUPDATE = strUPDATE & ",J400305 = " + "''"

                    strUPDATE = strUPDATE & ",J400306 = " + "''"

                    strUPDATE = strUPDATE & ",J400307 = " + "''"

                    strUPDATE = strUPDATE & ",J400308 = " + "''"

                    strUPDATE = strUPDATE & ",J400309 = " + "''"

                    strUPDATE = strUPDATE & ",J400401 = " + "''"

                    strUPDATE = strUPDATE & ",J400402 = " + "''"

                    strUPDATE = strUPDATE & ",J400403 = " + "''"

                    strUPDATE = strUPDATE & ",J400404 = " + "''"

                    strUPDATE = strUPDATE & ",J400405 = " + "''"

                    strUPDATE = strUPDATE & ",J400406 = " + "''"

                    strUPDATE = strUPDATE & ",J400407 = " + "''"

                    strUPDATE = strUPDATE & ",J400408 = " + "''"

                    strUPDATE = strUPDATE & ",J400409 = " + "''"

                    strUPDATE = strUPDATE & ",J404001 = " + "''"

                    strUPDATE = strUPDATE & ",J404002 = " + "''"

                    strUPDATE = strUPDATE & ",J404003 = " + "''"

                    strUPDATE = strUPDATE & ",J404004 = " + "''"

                    strUPDATE = strUPDATE & ",J404005 = " + "''"

                    strUPDATE = strUPDATE & ",J404006 = " + "''"

                    strUPDATE = strUPDATE & ",J404007 = " + "''"

                    strUPDATE = strUPDATE & ",J404008 = " + "''"

                    strUPDATE = strUPDATE & ",J404009 = " + "''"

                    ' J4041 is the first numeric J4 group, matching the switch from '' to 0 at
                    ' J3041.
                    strUPDATE = strUPDATE & ",J404101 =  " & 0

                    strUPDATE = strUPDATE & ",J404102 =  " & 0

                    strUPDATE = strUPDATE & ",J404103 =  " & 0

                    strUPDATE = strUPDATE & ",J404104 =  " & 0

                    strUPDATE = strUPDATE & ",J404105 =  " & 0

                    strUPDATE = strUPDATE & ",J404106 =  " & 0

                    strUPDATE = strUPDATE & ",J404107 =  " & 0

                    strUPDATE = strUPDATE & ",J404108 =  " & 0

                    strUPDATE = strUPDATE & ",J404109 =  " & 0

                    ' J4044 follows J4041 directly, mirroring the J3 order, with J4042, J4047 and
                    ' J4048 left unchanged.
                    strUPDATE = strUPDATE & ",J404401 =  " & 0

                    strUPDATE = strUPDATE & ",J404402 =  " & 0

                    strUPDATE = strUPDATE & ",J404403 =  " & 0

                    strUPDATE = strUPDATE & ",J404404 =  " & 0

                    strUPDATE = strUPDATE & ",J404405 =  " & 0

                    strUPDATE = strUPDATE & ",J404406 =  " & 0

                    strUPDATE = strUPDATE & ",J404407 =  " & 0

                    strUPDATE = strUPDATE & ",J404408 =  " & 0

                    strUPDATE = strUPDATE & ",J404409 =  " & 0

                    ' The J4045 group closes the SET list. Its last item, J404509, has no trailing
                    ' comma, which lets the where clause be appended directly after it.
                    strUPDATE = strUPDATE & ",J404501 =  " & 0

                    strUPDATE = strUPDATE & ",J404502 =  " & 0

                    strUPDATE = strUPDATE & ",J404503 =  " & 0

                    strUPDATE = strUPDATE & ",J404504 =  " & 0

                    strUPDATE = strUPDATE & ",J404505 =  " & 0

                    strUPDATE = strUPDATE & ",J404506 =  " & 0

                    strUPDATE = strUPDATE & ",J404507 =  " & 0

                    strUPDATE = strUPDATE & ",J404508 =  " & 0

                    strUPDATE = strUPDATE & ",J404509 =  " & 0

                    ' PKSEQ is inserted without quotes, so it must be numeric. Each statement
                    ' changes only the one row read.
                    strUPDATE += " where PKSEQ = " & tdr("tb1_PKSEQ") & ";"

                    'SQL文の実行
                    _database.ExecuteSql(strUPDATE)
                Loop
            End If

            ' This assignment is reached only after every selected row's UPDATE has returned
            ' without an exception, including the case where no row was selected.
            J06001更CL2 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J06001更CL2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path. That is why
            ' it is declared outside the Try.
            If tdr IsNot Nothing Then
                ' Disposing the reader closes it and frees the result set of the select.
                tdr.Dispose()
            End If
        End Try

        ' By this point the Finally block has already run, and the function returns the True set
        ' inside the Try.
        Exit Function

    End Function
    '*******************************************************************************************
    '   機能：基本情報の特定健診情報を更新する
    ' 　引数：
    '   戻値：True=更新成功、False=更新失敗
    '*******************************************************************************************
    Public Function J06001更ST() As Boolean

        ' This renumbers DIV across the whole JISY07WK table. Unlike J06001更CL2, it does not read
        ' PrefectureNumber, InsurerNumber or FiscalYear.
        Dim tdr As Odbc.OdbcDataReader = Nothing
        ' As in J06001更CL2, False is only the starting value. Every exception is rethrown from the
        ' Catch, so the caller receives True or an exception.
        J06001更ST = False

        ' The select has no where clause, so every row of JISY07WK is read and numbered.
        Dim strSQL As String
        'SQL文の編集
        strSQL = "select "
        ' The loop reads two aliases from this list: tb1_HCD, which drives the counter, and
        ' tb1_CHKKEY, which targets the UPDATE. Renaming either alias breaks the loop.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' J0001 is the tie-breaker inside an HCD when J0041 values are equal. Rows with equal
        ' J0041 receive their numbers in ascending J0001 order.
        strSQL += ",tb1.J0001 as tb1_J0001"
        strSQL += ",tb1.J0002 as tb1_J0002"
        strSQL += ",tb1.J0003 as tb1_J0003"
        strSQL += ",tb1.J0004 as tb1_J0004"
        strSQL += ",tb1.J0040 as tb1_J0040"
        ' J0041 is the main ordering inside an HCD, in descending order. Example: one HCD with
        ' J0041 20 (J0001 4), J0041 20 (J0001 7) and J0041 10 receives DIV 1, 2 and 3.
        strSQL += ",tb1.J0041 as tb1_J0041"
        strSQL += ",tb1.J0042 as tb1_J0042"
        strSQL += ",tb1.J0044 as tb1_J0044"
        strSQL += ",tb1.J0045 as tb1_J0045"
        strSQL += " from JISY07WK as tb1"
        ' HCD must stay the first sort key, because the counter below resets only when HCD
        ' changes. If another key came first, one insurer's rows would be split and numbered from
        ' 1 more than once. Within an HCD, the highest J0041 gets 1, and ties go by J0001
        ' ascending.
        strSQL += " order by tb1.HCD ASC ,tb1.J0041 DESC ,tb1.J0001 ASC;"

        ' gSEQ is the running number within the current HCD, and gSEX holds the HCD of the
        ' previous row. Starting gSEX at 0 is harmless: if the first HCD is 0, the Else branch
        ' raises gSEQ from 0 to 1, so numbering still starts at 1.
        Dim gSEQ As Integer = 0
        ' gSEX is an Integer compared against the reader's HCD value, so HCD values must be
        ' numeric for the comparison and the CInt below to work.
        Dim gSEX As Integer = 0
        ' The Try covers both the select and every UPDATE, so a failure on any row is wrapped and
        ' rethrown with this method's name. Rows updated before the failure keep their new DIV,
        ' since no transaction is opened here.
        Try
            'SQL文の実行
            tdr = _database.ExecuteSql2(strSQL)
            '***************************************************************************************************************************
            Dim strUPDATE As String
            ' An empty JISY07WK skips the loop and leaves gSEQ and gSEX unused.
            If tdr.HasRows = True Then
                ' DIV is not one of the order by keys, so the UPDATEs issued inside the loop do
                ' not change the sort order the select was given.
                Do Until tdr.Read = False

                    ' Rows arrive grouped by HCD, so a change of HCD starts a new run at 1. For
                    ' example, HCD values 3, 3, 3, 8 receive DIV 1, 2, 3, 1.
                    If gSEX <> tdr("tb1_HCD") Then
                        ' gSEX is stored as an Integer, so the next row's comparison is made
                        ' against a number and not the raw reader value.
                        gSEX = CInt(tdr("tb1_HCD"))
                        ' Resetting gSEQ to 1 here is what makes each HCD group start its
                        ' numbering again.
                        gSEQ = 1
                    Else
                        ' Within the same HCD, each further row gets one more than the previous
                        ' row. Example: the fourth row of an HCD gets DIV 4.
                        gSEQ = gSEQ + 1
                    End If

                    ' DIV is the only column this statement changes. No other column of the work
                    ' row is touched.
                    strUPDATE = "UPDATE JISY07WK SET "
                    '世帯内連番（８枝番）
                    strUPDATE = strUPDATE & " DIV =  " & gSEQ.ToString

                    ' CHKKEY is quoted, with single quotes doubled, so a key containing ' stays
                    ' one literal. CHKKEY must identify one row. Rows sharing a key all end with
                    ' the number of the last of them read.
                    strUPDATE += " where CHKKEY ='" & Convert.ToString(tdr("tb1_CHKKEY")).Replace("'", "''") & "'" & ";"

                    'SQL文の実行
                    _database.ExecuteSql(strUPDATE)
                Loop
            End If

            ' An empty work table issues no UPDATE and still returns True. Any failure is rethrown
            ' below, so this method never returns False either.
            J06001更ST = True
        Catch ex As Exception
            ' As in J06001更CL2, the method name is prefixed to the message and the original
            ' exception is kept as the inner exception.
            Throw New Exception("J06001更ST " & ex.Message, ex)
        Finally
            ' Declaring tdr before the Try lets this block dispose it even when ExecuteSql2 itself
            ' throws and tdr stays Nothing.
            If tdr IsNot Nothing Then
                ' The reader is disposed on both the success path and the exception path.
                tdr.Dispose()
            End If
        End Try

        ' The Finally block has run before this line, and the function returns the True set at the
        ' end of the Try.
        Exit Function

    End Function

End Class
