' Two batch updates on the JISY07 tables, both driven by the same pattern: open a reader over a
' select, then issue one UPDATE per row through _database.ExecuteSql while that reader is still
' open. J06002更CL2 resets the J3 and J4 result columns of JISY07002 rows for the fiscal year and
' prefecture held in the class's FiscalYear and PrefectureNumber, choosing insurers by gikbn1.
' J06002更ST numbers the rows of JISY07WK within each HCD group and stores that number in DIV. Each
' method returns True only after every row is processed. Any failure is rethrown with the method
' name prefixed, and the reader is disposed in every case.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears the JISY07002 rows picked by gikbn1, one UPDATE per row keyed on PKSEQ. With gikbn1 =
    ''' 0, it clears the single insurer held in InsurerNumber. With gikbn1 = 1, it clears every
    ''' insurer whose 保険者マスタ row has SEL = 1. Any other value matches neither branch of the where
    ''' clause, so no rows are read and the method still returns True without changing anything.
    ''' </summary>
    Public Function J06002更CL2(gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        ' The select names many columns, but the loop reads only tb1_PKSEQ. The update below also
        ' touches fewer columns than are listed here: the J3042xx, J3047xx, J3048xx, J4042xx,
        ' J4047xx and J4048xx groups are selected but left unchanged.
        Dim sql As String = "select "
        Dim sqlUpdate As String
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
        sql &= ",tb1.J300108 as tb1_J300108"
        sql &= ",tb1.J300109 as tb1_J300109"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300208 as tb1_J300208"
        sql &= ",tb1.J300209 as tb1_J300209"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300308 as tb1_J300308"
        sql &= ",tb1.J300309 as tb1_J300309"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J300408 as tb1_J300408"
        sql &= ",tb1.J300409 as tb1_J300409"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304008 as tb1_J304008"
        sql &= ",tb1.J304009 as tb1_J304009"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304108 as tb1_J304108"
        sql &= ",tb1.J304109 as tb1_J304109"
        sql &= ",tb1.J304201 as tb1_J304201"
        sql &= ",tb1.J304202 as tb1_J304202"
        sql &= ",tb1.J304203 as tb1_J304203"
        sql &= ",tb1.J304204 as tb1_J304204"
        sql &= ",tb1.J304205 as tb1_J304205"
        sql &= ",tb1.J304206 as tb1_J304206"
        sql &= ",tb1.J304207 as tb1_J304207"
        sql &= ",tb1.J304208 as tb1_J304208"
        sql &= ",tb1.J304209 as tb1_J304209"
        sql &= ",tb1.J304701 as tb1_J304701"
        sql &= ",tb1.J304702 as tb1_J304702"
        sql &= ",tb1.J304703 as tb1_J304703"
        sql &= ",tb1.J304704 as tb1_J304704"
        sql &= ",tb1.J304705 as tb1_J304705"
        sql &= ",tb1.J304706 as tb1_J304706"
        sql &= ",tb1.J304707 as tb1_J304707"
        sql &= ",tb1.J304708 as tb1_J304708"
        sql &= ",tb1.J304709 as tb1_J304709"
        sql &= ",tb1.J304801 as tb1_J304801"
        sql &= ",tb1.J304802 as tb1_J304802"
        sql &= ",tb1.J304803 as tb1_J304803"
        sql &= ",tb1.J304804 as tb1_J304804"
        sql &= ",tb1.J304805 as tb1_J304805"
        sql &= ",tb1.J304806 as tb1_J304806"
        sql &= ",tb1.J304807 as tb1_J304807"
        sql &= ",tb1.J304808 as tb1_J304808"
        sql &= ",tb1.J304809 as tb1_J304809"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304408 as tb1_J304408"
        sql &= ",tb1.J304409 as tb1_J304409"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"
        sql &= ",tb1.J304508 as tb1_J304508"
        sql &= ",tb1.J304509 as tb1_J304509"
        sql &= ",tb1.J400101 as tb1_J400101"
        sql &= ",tb1.J400102 as tb1_J400102"
        sql &= ",tb1.J400103 as tb1_J400103"
        sql &= ",tb1.J400104 as tb1_J400104"
        sql &= ",tb1.J400105 as tb1_J400105"
        sql &= ",tb1.J400106 as tb1_J400106"
        sql &= ",tb1.J400107 as tb1_J400107"
        sql &= ",tb1.J400108 as tb1_J400108"
        sql &= ",tb1.J400109 as tb1_J400109"
        sql &= ",tb1.J400201 as tb1_J400201"
        sql &= ",tb1.J400202 as tb1_J400202"
        sql &= ",tb1.J400203 as tb1_J400203"
        sql &= ",tb1.J400204 as tb1_J400204"
        sql &= ",tb1.J400205 as tb1_J400205"
        sql &= ",tb1.J400206 as tb1_J400206"
        sql &= ",tb1.J400207 as tb1_J400207"
        sql &= ",tb1.J400208 as tb1_J400208"
        sql &= ",tb1.J400209 as tb1_J400209"
        sql &= ",tb1.J400301 as tb1_J400301"
        sql &= ",tb1.J400302 as tb1_J400302"
        sql &= ",tb1.J400303 as tb1_J400303"
        sql &= ",tb1.J400304 as tb1_J400304"
        sql &= ",tb1.J400305 as tb1_J400305"
        sql &= ",tb1.J400306 as tb1_J400306"
        sql &= ",tb1.J400307 as tb1_J400307"
        sql &= ",tb1.J400308 as tb1_J400308"
        sql &= ",tb1.J400309 as tb1_J400309"
        sql &= ",tb1.J400401 as tb1_J400401"
        sql &= ",tb1.J400402 as tb1_J400402"
        sql &= ",tb1.J400403 as tb1_J400403"
        sql &= ",tb1.J400404 as tb1_J400404"
        sql &= ",tb1.J400405 as tb1_J400405"
        sql &= ",tb1.J400406 as tb1_J400406"
        sql &= ",tb1.J400407 as tb1_J400407"
        sql &= ",tb1.J400408 as tb1_J400408"
        sql &= ",tb1.J400409 as tb1_J400409"
        sql &= ",tb1.J404001 as tb1_J404001"
        sql &= ",tb1.J404002 as tb1_J404002"
        sql &= ",tb1.J404003 as tb1_J404003"
        sql &= ",tb1.J404004 as tb1_J404004"
        sql &= ",tb1.J404005 as tb1_J404005"
        sql &= ",tb1.J404006 as tb1_J404006"
        sql &= ",tb1.J404007 as tb1_J404007"
        sql &= ",tb1.J404008 as tb1_J404008"
        sql &= ",tb1.J404009 as tb1_J404009"
        sql &= ",tb1.J404101 as tb1_J404101"
        sql &= ",tb1.J404102 as tb1_J404102"
        sql &= ",tb1.J404103 as tb1_J404103"
        sql &= ",tb1.J404104 as tb1_J404104"
        sql &= ",tb1.J404105 as tb1_J404105"
        sql &= ",tb1.J404106 as tb1_J404106"
        sql &= ",tb1.J404107 as tb1_J404107"
        sql &= ",tb1.J404108 as tb1_J404108"
        sql &= ",tb1.J404109 as tb1_J404109"
        sql &= ",tb1.J404201 as tb1_J404201"
        sql &= ",tb1.J404202 as tb1_J404202"
        sql &= ",tb1.J404203 as tb1_J404203"
        sql &= ",tb1.J404204 as tb1_J404204"
        sql &= ",tb1.J404205 as tb1_J404205"
        sql &= ",tb1.J404206 as tb1_J404206"
        sql &= ",tb1.J404207 as tb1_J404207"
        sql &= ",tb1.J404208 as tb1_J404208"
        sql &= ",tb1.J404209 as tb1_J404209"
        sql &= ",tb1.J404701 as tb1_J404701"
        sql &= ",tb1.J404702 as tb1_J404702"
        sql &= ",tb1.J404703 as tb1_J404703"
        sql &= ",tb1.J404704 as tb1_J404704"
        sql &= ",tb1.J404705 as tb1_J404705"
        sql &= ",tb1.J404706 as tb1_J404706"
        sql &= ",tb1.J404707 as tb1_J404707"
        sql &= ",tb1.J404708 as tb1_J404708"
        sql &= ",tb1.J404709 as tb1_J404709"
        sql &= ",tb1.J404801 as tb1_J404801"
        sql &= ",tb1.J404802 as tb1_J404802"
        sql &= ",tb1.J404803 as tb1_J404803"
        sql &= ",tb1.J404804 as tb1_J404804"
        sql &= ",tb1.J404805 as tb1_J404805"
        sql &= ",tb1.J404806 as tb1_J404806"
        sql &= ",tb1.J404807 as tb1_J404807"
        sql &= ",tb1.J404808 as tb1_J404808"
        sql &= ",tb1.J404809 as tb1_J404809"
        sql &= ",tb1.J404401 as tb1_J404401"
        sql &= ",tb1.J404402 as tb1_J404402"
        sql &= ",tb1.J404403 as tb1_J404403"
        sql &= ",tb1.J404404 as tb1_J404404"
        sql &= ",tb1.J404405 as tb1_J404405"
        sql &= ",tb1.J404406 as tb1_J404406"
        sql &= ",tb1.J404407 as tb1_J404407"
        sql &= ",tb1.J404408 as tb1_J404408"
        sql &= ",tb1.J404409 as tb1_J404409"
        sql &= ",tb1.J404501 as tb1_J404501"
        sql &= ",tb1.J404502 as tb1_J404502"
        sql &= ",tb1.J404503 as tb1_J404503"
        sql &= ",tb1.J404504 as tb1_J404504"
        sql &= ",tb1.J404505 as tb1_J404505"
        sql &= ",tb1.J404506 as tb1_J404506"
        sql &= ",tb1.J404507 as tb1_J404507"
        sql &= ",tb1.J404508 as tb1_J404508"
        sql &= ",tb1.J404509 as tb1_J404509"
        sql &= " from JISY07002 as tb1"
        ' FiscalYear goes in as a quoted string literal, while PrefectureNumber, InsurerNumber and
        ' gikbn1 go in unquoted as numbers. Changing a column's type in the table means changing
        ' the quoting here too.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is spliced into the SQL as a constant, so exactly one side of the OR can be true.
        ' For example, gikbn1 = 0 turns this into (HCD = InsurerNumber and 0 = 0) or (... and 0 =
        ' 1), so only the single-insurer test remains.
        sql &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        sql &= " and   " & gikbn1.ToString & " = 0)"
        ' A scalar subquery fetches the SEL flag from 保険者マスタ for the row's own TCD and HCD. If no
        ' master row exists, the subquery yields null, the comparison with 1 is not true, and the
        ' row is skipped.
        sql &= " or ( (select "
        sql &= "SEL "
        sql &= "from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) "
        sql &= " = 1 "
        sql &= " and   " & gikbn1.ToString & "= 1))"
        ' Both limits are numeric literals, so 001 is just 1 and the range is HCD 1 through 299
        ' inclusive. DIV = 01 likewise compares with the number 1.
        sql &= " and  tb1.HCD between 001 and 299 "
        sql &= " and  tb1.DIV = 01 "
        Try
            ' ExecuteSql2 returns the open reader over the selection. Every update below runs
            ' through ExecuteSql while this reader is still open.
            reader = _database.ExecuteSql2(sql)
            'update
            If reader.HasRows Then
                ' Each selected row gets its own UPDATE, so for n rows the method makes n separate
                ' ExecuteSql calls. A failure part way through leaves the earlier rows already
                ' cleared.
                While reader.Read()
                    sqlUpdate = "UPDATE JISY07002 SET "
                    ' The column groups split two ways. J3001xx to J3004xx, J3040xx, J4001xx to
                    ' J4004xx and J4040xx are set to empty strings. The J3041xx, J3044xx, J3045xx,
                    ' J4041xx, J4044xx and J4045xx groups are set to 0.
                    sqlUpdate &= " J300101 = ''"
                    sqlUpdate &= ",J300102 = ''"
                    sqlUpdate &= ",J300103 = ''"
                    sqlUpdate &= ",J300104 = ''"
                    sqlUpdate &= ",J300105 = ''"
                    sqlUpdate &= ",J300106 = ''"
                    sqlUpdate &= ",J300107 = ''"
                    sqlUpdate &= ",J300108 = ''"
                    sqlUpdate &= ",J300109 = ''"
                    sqlUpdate &= ",J300201 = ''"
                    sqlUpdate &= ",J300202 = ''"
                    sqlUpdate &= ",J300203 = ''"
                    sqlUpdate &= ",J300204 = ''"
                    sqlUpdate &= ",J300205 = ''"
                    sqlUpdate &= ",J300206 = ''"
                    sqlUpdate &= ",J300207 = ''"
                    sqlUpdate &= ",J300208 = ''"
                    sqlUpdate &= ",J300209 = ''"
                    sqlUpdate &= ",J300301 = ''"
                    sqlUpdate &= ",J300302 = ''"
                    sqlUpdate &= ",J300303 = ''"
                    sqlUpdate &= ",J300304 = ''"
                    sqlUpdate &= ",J300305 = ''"
                    sqlUpdate &= ",J300306 = ''"
                    sqlUpdate &= ",J300307 = ''"
                    sqlUpdate &= ",J300308 = ''"
                    sqlUpdate &= ",J300309 = ''"
                    sqlUpdate &= ",J300401 = ''"
                    sqlUpdate &= ",J300402 = ''"
                    sqlUpdate &= ",J300403 = ''"
                    sqlUpdate &= ",J300404 = ''"
                    sqlUpdate &= ",J300405 = ''"
                    sqlUpdate &= ",J300406 = ''"
                    sqlUpdate &= ",J300407 = ''"
                    sqlUpdate &= ",J300408 = ''"
                    sqlUpdate &= ",J300409 = ''"
                    sqlUpdate &= ",J304001 = ''"
                    sqlUpdate &= ",J304002 = ''"
                    sqlUpdate &= ",J304003 = ''"
                    sqlUpdate &= ",J304004 = ''"
                    sqlUpdate &= ",J304005 = ''"
                    sqlUpdate &= ",J304006 = ''"
                    sqlUpdate &= ",J304007 = ''"
                    sqlUpdate &= ",J304008 = ''"
                    sqlUpdate &= ",J304009 = ''"
                    ' Concatenating the integer 0 just puts the literal 0 into the SQL text,
                    ' giving for example ",J304101 =  0".
                    sqlUpdate &= ",J304101 =  " & 0 & ""
                    sqlUpdate &= ",J304102 =  " & 0 & ""
                    sqlUpdate &= ",J304103 =  " & 0 & ""
                    sqlUpdate &= ",J304104 =  " & 0 & ""
                    sqlUpdate &= ",J304105 =  " & 0 & ""
                    sqlUpdate &= ",J304106 =  " & 0 & ""
                    sqlUpdate &= ",J304107 =  " & 0 & ""
                    sqlUpdate &= ",J304108 =  " & 0 & ""
                    sqlUpdate &= ",J304109 =  " & 0 & ""
                    sqlUpdate &= ",J304401 =  " & 0 & ""
                    sqlUpdate &= ",J304402 =  " & 0 & ""
                    sqlUpdate &= ",J304403 =  " & 0 & ""
                    sqlUpdate &= ",J304404 =  " & 0 & ""
                    sqlUpdate &= ",J304405 =  " & 0 & ""
                    sqlUpdate &= ",J304406 =  " & 0 & ""
                    sqlUpdate &= ",J304407 =  " & 0 & ""
                    sqlUpdate &= ",J304408 =  " & 0 & ""
                    sqlUpdate &= ",J304409 =  " & 0 & ""
                    sqlUpdate &= ",J304501 =  " & 0 & ""
                    sqlUpdate &= ",J304502 =  " & 0 & ""
                    sqlUpdate &= ",J304503 =  " & 0 & ""
                    sqlUpdate &= ",J304504 =  " & 0 & ""
                    sqlUpdate &= ",J304505 =  " & 0 & ""
                    sqlUpdate &= ",J304506 =  " & 0 & ""
                    sqlUpdate &= ",J304507 =  " & 0 & ""
                    sqlUpdate &= ",J304508 =  " & 0 & ""
                    sqlUpdate &= ",J304509 =  " & 0 & ""
                    sqlUpdate &= ",J400101 = ''"
                    sqlUpdate &= ",J400102 = ''"
                    sqlUpdate &= ",J400103 = ''"
                    sqlUpdate &= ",J400104 = ''"
                    sqlUpdate &= ",J400105 = ''"
                    sqlUpdate &= ",J400106 = ''"
                    sqlUpdate &= ",J400107 = ''"
                    sqlUpdate &= ",J400108 = ''"
                    sqlUpdate &= ",J400109 = ''"
                    sqlUpdate &= ",J400201 = ''"
                    sqlUpdate &= ",J400202 = ''"
                    sqlUpdate &= ",J400203 = ''"
                    sqlUpdate &= ",J400204 = ''"
                    sqlUpdate &= ",J400205 = ''"
                    sqlUpdate &= ",J400206 = ''"
                    sqlUpdate &= ",J400207 = ''"
                    sqlUpdate &= ",J400208 = ''"
                    sqlUpdate &= ",J400209 = ''"
                    sqlUpdate &= ",J400301 = ''"
                    sqlUpdate &= ",J400302 = ''"
                    sqlUpdate &= ",J400303 = ''"
                    sqlUpdate &= ",J400304 = ''"
                    sqlUpdate &= ",J400305 = ''"
                    sqlUpdate &= ",J400306 = ''"
                    sqlUpdate &= ",J400307 = ''"
                    sqlUpdate &= ",J400308 = ''"
                    sqlUpdate &= ",J400309 = ''"
                    sqlUpdate &= ",J400401 = ''"
                    sqlUpdate &= ",J400402 = ''"
                    sqlUpdate &= ",J400403 = ''"
                    sqlUpdate &= ",J400404 = ''"
                    sqlUpdate &= ",J400405 = ''"
                    sqlUpdate &= ",J400406 = ''"
                    sqlUpdate &= ",J400407 = ''"
                    sqlUpdate &= ",J400408 = ''"
                    sqlUpdate &= ",J400409 = ''"
                    sqlUpdate &= ",J404001 = ''"
                    sqlUpdate &= ",J404002 = ''"
                    sqlUpdate &= ",J404003 = ''"
                    sqlUpdate &= ",J404004 = ''"
                    sqlUpdate &= ",J404005 = ''"
                    sqlUpdate &= ",J404006 = ''"
                    sqlUpdate &= ",J404007 = ''"
                    sqlUpdate &= ",J404008 = ''"
                    sqlUpdate &= ",J404009 = ''"
                    sqlUpdate &= ",J404101 =  " & 0 & ""
                    sqlUpdate &= ",J404102 =  " & 0 & ""
                    sqlUpdate &= ",J404103 =  " & 0 & ""
                    sqlUpdate &= ",J404104 =  " & 0 & ""
                    sqlUpdate &= ",J404105 =  " & 0 & ""
                    sqlUpdate &= ",J404106 =  " & 0 & ""
                    sqlUpdate &= ",J404107 =  " & 0 & ""
                    sqlUpdate &= ",J404108 =  " & 0 & ""
                    sqlUpdate &= ",J404109 =  " & 0 & ""
                    sqlUpdate &= ",J404401 =  " & 0 & ""
                    sqlUpdate &= ",J404402 =  " & 0 & ""
                    sqlUpdate &= ",J404403 =  " & 0 & ""
                    sqlUpdate &= ",J404404 =  " & 0 & ""
                    sqlUpdate &= ",J404405 =  " & 0 & ""
                    sqlUpdate &= ",J404406 =  " & 0 & ""
                    sqlUpdate &= ",J404407 =  " & 0 & ""
                    sqlUpdate &= ",J404408 =  " & 0 & ""
                    sqlUpdate &= ",J404409 =  " & 0 & ""
                    sqlUpdate &= ",J404501 =  " & 0 & ""
                    sqlUpdate &= ",J404502 =  " & 0 & ""
                    sqlUpdate &= ",J404503 =  " & 0 & ""
                    sqlUpdate &= ",J404504 =  " & 0 & ""
                    sqlUpdate &= ",J404505 =  " & 0 & ""
                    sqlUpdate &= ",J404506 =  " & 0 & ""
                    sqlUpdate &= ",J404507 =  " & 0 & ""
                    sqlUpdate &= ",J404508 =  " & 0 & ""
                    sqlUpdate &= ",J404509 =  " & 0 & ""
                    ' The row's PKSEQ value is concatenated unquoted, so only the single row just
                    ' read is updated.
                    sqlUpdate += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlUpdate)
                End While
            End If
            ' Reached only after every row has been updated, or at once when the selection is
            ' empty. Errors never produce a False return; they leave through the Catch below.
            result = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name so the caller can tell which step failed.
            Throw New Exception("J06002更CL2 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released even if an UPDATE in
            ' the loop threw.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Gives each JISY07WK row a running number within its HCD group, starting at 1, and writes it
    ''' to DIV through an UPDATE keyed on CHKKEY. The order by clause fixes the numbering: HCD
    ''' ascending, then J0041 descending, then J0001 ascending. For example, rows sorted as HCD 5,
    ''' 5, 5, 7 get DIV 1, 2, 3, 1. Rows that share a CHKKEY are all overwritten by each UPDATE for
    ''' that key.
    ''' </summary>
    Public Function J06002更ST() As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim sql As String = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0002 as tb1_J0002"
        sql &= ",tb1.J0003 as tb1_J0003"
        sql &= ",tb1.J0004 as tb1_J0004"
        sql &= ",tb1.J0040 as tb1_J0040"
        sql &= ",tb1.J0041 as tb1_J0041"
        sql &= ",tb1.J0042 as tb1_J0042"
        sql &= ",tb1.J0044 as tb1_J0044"
        sql &= ",tb1.J0045 as tb1_J0045"
        sql &= " from JISY07WK as tb1"
        ' The loop relies on this sort to make each HCD's rows contiguous. Without it, an HCD that
        ' reappeared later would restart at 1 and reuse numbers already written.
        sql &= " order by tb1.HCD ASC ,tb1.J0041 DESC ,tb1.J0001 ASC;"
        Dim sqlUpdate As String
        ' intSeq is the number given to the current row. intHokensya holds the HCD of the group
        ' being numbered.
        Dim intSeq As Integer = 0
        ' Starting at 0 means a first row with a nonzero HCD always opens a new group. If the
        ' first HCD is 0, the Else branch raises intSeq from 0 to 1, so that row is still numbered
        ' 1.
        Dim intHokensya As Integer = 0
        Try
            reader = _database.ExecuteSql2(sql)

            If reader.HasRows Then
                While reader.Read()
                    ' reader("tb1_HCD") comes back as Object, and the comparison and assignment
                    ' convert it to Integer at run time. A null or non-numeric HCD would throw
                    ' here and end the method through the Catch.
                    If intHokensya <> reader("tb1_HCD") Then
                        intHokensya = reader("tb1_HCD")
                        intSeq = 1
                    Else
                        intSeq += 1
                    End If
                    sqlUpdate = "UPDATE JISY07WK SET "
                    ' intSeq is written unquoted, so DIV receives a number: 1 for the first row of
                    ' each HCD group, then 2, 3 and so on.
                    sqlUpdate &= " DIV =  " & intSeq.ToString & ""
                    ' Replace doubles every single quote so the CHKKEY stays one string literal.
                    ' For example, a key ab'c becomes 'ab''c' in the SQL.
                    sqlUpdate += " where CHKKEY ='" & Replace(reader("tb1_CHKKEY").ToString(), "'", "''") & "';"
                    ' Each row is written with its own ExecuteSql call while the reader stays
                    ' open. If one fails, the rows already renumbered keep their new DIV values.
                    _database.ExecuteSql(sqlUpdate)
                End While
            End If
            ' An empty JISY07WK skips the loop and still returns True, with nothing updated.
            result = True
        Catch ex As Exception
            ' Same wrapping as in J06002更CL2: the method name is prefixed to the message and the
            ' original exception is kept as InnerException.
            Throw New Exception("J06002更ST " + ex.Message, ex)
        Finally
            ' Releases the reader whether the loop finished or an update threw.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return result
    End Function
End Class
