' Fills the detail columns of JISY07002 rows for the current FiscalYear, PrefectureNumber and
' insurer scope, one database UPDATE per matching row. J06001更32 resets the suffixed column groups
' of each DIV 00 row: J3001xx to J3004xx and J3040xx become empty strings, and J3041xx, J3044xx
' and J3045xx become 0. J06001更33 joins the same rows to JISY07WK and writes each work row's
' values into the column group whose two-digit suffix equals that work row's DIV. J3045xx is
' derived as J0041 times J0044 with no decimals. Both methods use the same scope filter driven by
' gikbn1. Running 更32 before 更33 leaves suffixes with no work row blank or zero rather than
' holding earlier values.
Option Strict Off
Imports System.Data.Odbc
Imports System.Math


Partial Public Class ClsKousinJ

#Region "更新処理"

    ''' <summary>                        
    ''' J06001更32    サブシート明細部ワークの作成(実績)     
    ''' </summary>
    ''' <param name="gikbn1">　 議会区分</param>
    ''' <returns></returns>
    ''' <remarks>2019/4/26</remarks>
    Public Function J06001更32(ByVal gikbn1 As Integer) As Boolean


        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before an exception was raised.
        Dim myAdapter As OdbcDataReader = Nothing
        '返り値
        J06001更32 = False
        ' Builds the read query column by column; the loop below only needs tb1_PKSEQ from each
        ' row, to key its UPDATE.
        Dim sSql As String = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TUKI as tb1_TUKI"
        sSql &= ",tb1.TCD as tb1_TCD"
        sSql &= ",tb1.HCD as tb1_HCD"
        sSql &= ",tb1.DIV as tb1_DIV"
        sSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSql &= ",tb1.J300101 as tb1_J300101"
        sSql &= ",tb1.J300102 as tb1_J300102"
        sSql &= ",tb1.J300103 as tb1_J300103"
        sSql &= ",tb1.J300104 as tb1_J300104"
        sSql &= ",tb1.J300105 as tb1_J300105"
        sSql &= ",tb1.J300106 as tb1_J300106"
        sSql &= ",tb1.J300107 as tb1_J300107"
        sSql &= ",tb1.J300108 as tb1_J300108"
        sSql &= ",tb1.J300109 as tb1_J300109"
        sSql &= ",tb1.J300201 as tb1_J300201"
        sSql &= ",tb1.J300202 as tb1_J300202"
        sSql &= ",tb1.J300203 as tb1_J300203"
        sSql &= ",tb1.J300204 as tb1_J300204"
        sSql &= ",tb1.J300205 as tb1_J300205"
        sSql &= ",tb1.J300206 as tb1_J300206"
        sSql &= ",tb1.J300207 as tb1_J300207"
        sSql &= ",tb1.J300208 as tb1_J300208"
        sSql &= ",tb1.J300209 as tb1_J300209"
        sSql &= ",tb1.J300301 as tb1_J300301"
        sSql &= ",tb1.J300302 as tb1_J300302"
        sSql &= ",tb1.J300303 as tb1_J300303"
        sSql &= ",tb1.J300304 as tb1_J300304"
        sSql &= ",tb1.J300305 as tb1_J300305"
        sSql &= ",tb1.J300306 as tb1_J300306"
        sSql &= ",tb1.J300307 as tb1_J300307"
        sSql &= ",tb1.J300308 as tb1_J300308"
        sSql &= ",tb1.J300309 as tb1_J300309"
        sSql &= ",tb1.J300401 as tb1_J300401"
        sSql &= ",tb1.J300402 as tb1_J300402"
        sSql &= ",tb1.J300403 as tb1_J300403"
        sSql &= ",tb1.J300404 as tb1_J300404"
        sSql &= ",tb1.J300405 as tb1_J300405"
        sSql &= ",tb1.J300406 as tb1_J300406"
        sSql &= ",tb1.J300407 as tb1_J300407"
        sSql &= ",tb1.J300408 as tb1_J300408"
        sSql &= ",tb1.J300409 as tb1_J300409"
        sSql &= ",tb1.J304001 as tb1_J304001"
        sSql &= ",tb1.J304002 as tb1_J304002"
        sSql &= ",tb1.J304003 as tb1_J304003"
        sSql &= ",tb1.J304004 as tb1_J304004"
        sSql &= ",tb1.J304005 as tb1_J304005"
        sSql &= ",tb1.J304006 as tb1_J304006"
        sSql &= ",tb1.J304007 as tb1_J304007"
        sSql &= ",tb1.J304008 as tb1_J304008"
        sSql &= ",tb1.J304009 as tb1_J304009"
        sSql &= ",tb1.J304101 as tb1_J304101"
        sSql &= ",tb1.J304102 as tb1_J304102"
        sSql &= ",tb1.J304103 as tb1_J304103"
        sSql &= ",tb1.J304104 as tb1_J304104"
        sSql &= ",tb1.J304105 as tb1_J304105"
        sSql &= ",tb1.J304106 as tb1_J304106"
        sSql &= ",tb1.J304107 as tb1_J304107"
        sSql &= ",tb1.J304108 as tb1_J304108"
        sSql &= ",tb1.J304109 as tb1_J304109"
        sSql &= ",tb1.J304201 as tb1_J304201"
        sSql &= ",tb1.J304202 as tb1_J304202"
        sSql &= ",tb1.J304203 as tb1_J304203"
        sSql &= ",tb1.J304204 as tb1_J304204"
        sSql &= ",tb1.J304205 as tb1_J304205"
        sSql &= ",tb1.J304206 as tb1_J304206"
        sSql &= ",tb1.J304207 as tb1_J304207"
        sSql &= ",tb1.J304208 as tb1_J304208"
        sSql &= ",tb1.J304209 as tb1_J304209"
        sSql &= ",tb1.J304401 as tb1_J304401"
        sSql &= ",tb1.J304402 as tb1_J304402"
        sSql &= ",tb1.J304403 as tb1_J304403"
        sSql &= ",tb1.J304404 as tb1_J304404"
        sSql &= ",tb1.J304405 as tb1_J304405"
        sSql &= ",tb1.J304406 as tb1_J304406"
        sSql &= ",tb1.J304407 as tb1_J304407"
        sSql &= ",tb1.J304408 as tb1_J304408"
        sSql &= ",tb1.J304409 as tb1_J304409"
        sSql &= ",tb1.J304501 as tb1_J304501"
        sSql &= ",tb1.J304502 as tb1_J304502"
        sSql &= ",tb1.J304503 as tb1_J304503"
        sSql &= ",tb1.J304504 as tb1_J304504"
        sSql &= ",tb1.J304505 as tb1_J304505"
        sSql &= ",tb1.J304506 as tb1_J304506"
        sSql &= ",tb1.J304507 as tb1_J304507"
        sSql &= ",tb1.J304508 as tb1_J304508"
        sSql &= ",tb1.J304509 as tb1_J304509"
        sSql &= ",tb1.J304701 as tb1_J304701"
        sSql &= ",tb1.J304702 as tb1_J304702"
        sSql &= ",tb1.J304703 as tb1_J304703"
        sSql &= ",tb1.J304704 as tb1_J304704"
        sSql &= ",tb1.J304705 as tb1_J304705"
        sSql &= ",tb1.J304706 as tb1_J304706"
        sSql &= ",tb1.J304707 as tb1_J304707"
        sSql &= ",tb1.J304708 as tb1_J304708"
        sSql &= ",tb1.J304709 as tb1_J304709"
        sSql &= ",tb1.J304801 as tb1_J304801"
        sSql &= ",tb1.J304802 as tb1_J304802"
        sSql &= ",tb1.J304803 as tb1_J304803"
        sSql &= ",tb1.J304804 as tb1_J304804"
        sSql &= ",tb1.J304805 as tb1_J304805"
        sSql &= ",tb1.J304806 as tb1_J304806"
        sSql &= ",tb1.J304807 as tb1_J304807"
        sSql &= ",tb1.J304808 as tb1_J304808"
        sSql &= ",tb1.J304809 as tb1_J304809"

        sSql &= " from JISY07002 as tb1"

        ' FiscalYear is embedded as a quoted string literal, while PrefectureNumber and
        ' InsurerNumber are embedded unquoted as numbers.
        sSql &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        sSql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        sSql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        ' gikbn1 is embedded as a literal, so each branch becomes a constant test. With gikbn1 = 0
        ' the filter reduces to HCD = InsurerNumber, because 0 = 0 is true and 0 = 1 is false.
        ' With gikbn1 = 1 only the 保険者マスタ branch can match. Any other value matches no rows, and
        ' the method still returns True.
        sSql &= "  and   " & gikbn1.ToString() & " = 0) or ( "
        ' Scalar subquery run per tb1 row; a tb1 row with no matching 保険者マスタ entry yields NULL, so
        ' NULL = 1 is not true and that row is excluded.
        sSql &= "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " 'ADD 2016/08/24 保険者マスタSELが選択された場合でも更新されない不具合修正
        sSql &= " = 1 " 'ADD 2016/08/24 保険者マスタSELが選択された場合でも更新されない不具合修正
        sSql &= " and   " & gikbn1.ToString() & "= 1))"
        ' Only DIV 0 rows are reset; rows with other DIV values in JISY07002 are left as they are.
        sSql &= "  and  tb1.DIV = 00 "

        Try
            'SQL文の実行
            myAdapter = _database.ExecuteSql2(sSql)
            ' With no matching rows the loop is skipped entirely and the method still reaches the
            ' True assignment.
            If myAdapter.HasRows = True Then
                While myAdapter.Read = True
                    Dim sSql2 As String
                    ' A separate UPDATE is built and executed for every row read, so the work done
                    ' grows with the number of matching rows.
                    sSql2 = "UPDATE JISY07002 SET "
                    sSql2 &= " J300101 = ''"
                    sSql2 &= ",J300102 = ''"
                    sSql2 &= ",J300103 = ''"
                    sSql2 &= ",J300104 = ''"
                    sSql2 &= ",J300105 = ''"
                    sSql2 &= ",J300106 = ''"
                    sSql2 &= ",J300107 = ''"
                    sSql2 &= ",J300108 = ''"
                    sSql2 &= ",J300109 = ''"
                    sSql2 &= ",J300201 = ''"
                    sSql2 &= ",J300202 = ''"
                    sSql2 &= ",J300203 = ''"
                    sSql2 &= ",J300204 = ''"
                    sSql2 &= ",J300205 = ''"
                    sSql2 &= ",J300206 = ''"
                    sSql2 &= ",J300207 = ''"
                    sSql2 &= ",J300208 = ''"
                    sSql2 &= ",J300209 = ''"
                    sSql2 &= ",J300301 = ''"
                    sSql2 &= ",J300302 = ''"
                    sSql2 &= ",J300303 = ''"
                    sSql2 &= ",J300304 = ''"
                    sSql2 &= ",J300305 = ''"
                    sSql2 &= ",J300306 = ''"
                    sSql2 &= ",J300307 = ''"
                    sSql2 &= ",J300308 = ''"
                    sSql2 &= ",J300309 = ''"
                    sSql2 &= ",J300401 = ''"
                    sSql2 &= ",J300402 = ''"
                    sSql2 &= ",J300403 = ''"
                    sSql2 &= ",J300404 = ''"
                    sSql2 &= ",J300405 = ''"
                    sSql2 &= ",J300406 = ''"
                    sSql2 &= ",J300407 = ''"
                    sSql2 &= ",J300408 = ''"
                    sSql2 &= ",J300409 = ''"
                    sSql2 &= ",J304001 = ''"
                    sSql2 &= ",J304002 = ''"
                    sSql2 &= ",J304003 = ''"
                    sSql2 &= ",J304004 = ''"
                    sSql2 &= ",J304005 = ''"
                    sSql2 &= ",J304006 = ''"
                    sSql2 &= ",J304007 = ''"
                    sSql2 &= ",J304008 = ''"
                    sSql2 &= ",J304009 = ''"

                    ' The numeric groups J3041xx, J3044xx and J3045xx are set to the literal 0;
                    ' concatenating the integer 0 writes the text "0" into the statement. J3042xx,
                    ' J3047xx and J3048xx are selected above but are not reset here.
                    sSql2 &= ",J304101 =  " & 0
                    sSql2 &= ",J304102 =  " & 0
                    sSql2 &= ",J304103 =  " & 0
                    sSql2 &= ",J304104 =  " & 0
                    sSql2 &= ",J304105 =  " & 0
                    sSql2 &= ",J304106 =  " & 0
                    sSql2 &= ",J304107 =  " & 0
                    sSql2 &= ",J304108 =  " & 0
                    sSql2 &= ",J304109 =  " & 0

                    sSql2 &= ",J304401 =  " & 0
                    sSql2 &= ",J304402 =  " & 0
                    sSql2 &= ",J304403 =  " & 0
                    sSql2 &= ",J304404 =  " & 0
                    sSql2 &= ",J304405 =  " & 0
                    sSql2 &= ",J304406 =  " & 0
                    sSql2 &= ",J304407 =  " & 0
                    sSql2 &= ",J304408 =  " & 0
                    sSql2 &= ",J304409 =  " & 0

                    sSql2 &= ",J304501 =  " & 0
                    sSql2 &= ",J304502 =  " & 0
                    sSql2 &= ",J304503 =  " & 0
                    sSql2 &= ",J304504 =  " & 0
                    sSql2 &= ",J304505 =  " & 0
                    sSql2 &= ",J304506 =  " & 0
                    sSql2 &= ",J304507 =  " & 0
                    sSql2 &= ",J304508 =  " & 0
                    sSql2 &= ",J304509 =  " & 0


                    ' The statement targets exactly one row through PKSEQ. The value is
                    ' concatenated unquoted, so it must be numeric for the SQL to parse.
                    sSql2 += " where PKSEQ = " & myAdapter("tb1_PKSEQ") & ";"
                    'SQL文の実行
                    _database.ExecuteSql(sSql2)

                End While
            End If
            ' Set only after every row has been updated; an exception partway through leaves
            ' earlier rows already updated and skips this assignment.
            J06001更32 = True
        Catch ex As Exception
            ' Rethrows with the method name prefixed to the message and the original exception
            ' kept as InnerException, so callers can tell which step failed.
            Throw New Exception("J06001更32 " & ex.Message, ex)
        Finally
            ' Disposes the reader on success and on failure, covering both the normal path and the
            ' rethrow path.
            If myAdapter IsNot Nothing Then
                myAdapter.Dispose()
            End If
        End Try


    End Function

    ''' <summary>
    ''' J06001更33    サブシート明細部ワークの作成(入力)     
    ''' </summary>
    ''' <param name="gikbn1">　 議会区分</param>
    ''' <returns></returns>
    ''' <remarks>2019/4/26</remarks>
    Public Function J06001更33(ByVal gikbn1 As Integer) As Boolean


        ' Same lifetime pattern as in J06001更32: Nothing until ExecuteSql2 returns, and disposed
        ' in Finally.
        Dim myAdapter As OdbcDataReader = Nothing
        '返り値
        J06001更33 = False
        Dim sSql As String = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TUKI as tb1_TUKI"
        sSql &= ",tb1.TCD as tb1_TCD"
        sSql &= ",tb1.HCD as tb1_HCD"
        sSql &= ",tb1.DIV as tb1_DIV"
        sSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSql &= ",tb1.J300101 as tb1_J300101"
        sSql &= ",tb1.J300102 as tb1_J300102"
        sSql &= ",tb1.J300103 as tb1_J300103"
        sSql &= ",tb1.J300104 as tb1_J300104"
        sSql &= ",tb1.J300105 as tb1_J300105"
        sSql &= ",tb1.J300106 as tb1_J300106"
        sSql &= ",tb1.J300107 as tb1_J300107"
        sSql &= ",tb1.J300108 as tb1_J300108"
        sSql &= ",tb1.J300109 as tb1_J300109"
        sSql &= ",tb1.J300201 as tb1_J300201"
        sSql &= ",tb1.J300202 as tb1_J300202"
        sSql &= ",tb1.J300203 as tb1_J300203"
        sSql &= ",tb1.J300204 as tb1_J300204"
        sSql &= ",tb1.J300205 as tb1_J300205"
        sSql &= ",tb1.J300206 as tb1_J300206"
        sSql &= ",tb1.J300207 as tb1_J300207"
        sSql &= ",tb1.J300208 as tb1_J300208"
        sSql &= ",tb1.J300209 as tb1_J300209"
        sSql &= ",tb1.J300301 as tb1_J300301"
        sSql &= ",tb1.J300302 as tb1_J300302"
        sSql &= ",tb1.J300303 as tb1_J300303"
        sSql &= ",tb1.J300304 as tb1_J300304"
        sSql &= ",tb1.J300305 as tb1_J300305"
        sSql &= ",tb1.J300306 as tb1_J300306"
        sSql &= ",tb1.J300307 as tb1_J300307"
        sSql &= ",tb1.J300308 as tb1_J300308"
        sSql &= ",tb1.J300309 as tb1_J300309"
        sSql &= ",tb1.J300401 as tb1_J300401"
        sSql &= ",tb1.J300402 as tb1_J300402"
        sSql &= ",tb1.J300403 as tb1_J300403"
        sSql &= ",tb1.J300404 as tb1_J300404"
        sSql &= ",tb1.J300405 as tb1_J300405"
        sSql &= ",tb1.J300406 as tb1_J300406"
        sSql &= ",tb1.J300407 as tb1_J300407"
        sSql &= ",tb1.J300408 as tb1_J300408"
        sSql &= ",tb1.J300409 as tb1_J300409"
        sSql &= ",tb1.J304001 as tb1_J304001"
        sSql &= ",tb1.J304002 as tb1_J304002"
        sSql &= ",tb1.J304003 as tb1_J304003"
        sSql &= ",tb1.J304004 as tb1_J304004"
        sSql &= ",tb1.J304005 as tb1_J304005"
        sSql &= ",tb1.J304006 as tb1_J304006"
        sSql &= ",tb1.J304007 as tb1_J304007"
        sSql &= ",tb1.J304008 as tb1_J304008"
        sSql &= ",tb1.J304009 as tb1_J304009"
        sSql &= ",tb1.J304101 as tb1_J304101"
        sSql &= ",tb1.J304102 as tb1_J304102"
        sSql &= ",tb1.J304103 as tb1_J304103"
        sSql &= ",tb1.J304104 as tb1_J304104"
        sSql &= ",tb1.J304105 as tb1_J304105"
        sSql &= ",tb1.J304106 as tb1_J304106"
        sSql &= ",tb1.J304107 as tb1_J304107"
        sSql &= ",tb1.J304108 as tb1_J304108"
        sSql &= ",tb1.J304109 as tb1_J304109"
        sSql &= ",tb1.J304201 as tb1_J304201"
        sSql &= ",tb1.J304202 as tb1_J304202"
        sSql &= ",tb1.J304203 as tb1_J304203"
        sSql &= ",tb1.J304204 as tb1_J304204"
        sSql &= ",tb1.J304205 as tb1_J304205"
        sSql &= ",tb1.J304206 as tb1_J304206"
        sSql &= ",tb1.J304207 as tb1_J304207"
        sSql &= ",tb1.J304208 as tb1_J304208"
        sSql &= ",tb1.J304209 as tb1_J304209"
        sSql &= ",tb1.J304401 as tb1_J304401"
        sSql &= ",tb1.J304402 as tb1_J304402"
        sSql &= ",tb1.J304403 as tb1_J304403"
        sSql &= ",tb1.J304404 as tb1_J304404"
        sSql &= ",tb1.J304405 as tb1_J304405"
        sSql &= ",tb1.J304406 as tb1_J304406"
        sSql &= ",tb1.J304407 as tb1_J304407"
        sSql &= ",tb1.J304408 as tb1_J304408"
        sSql &= ",tb1.J304409 as tb1_J304409"
        sSql &= ",tb1.J304501 as tb1_J304501"
        sSql &= ",tb1.J304502 as tb1_J304502"
        sSql &= ",tb1.J304503 as tb1_J304503"
        sSql &= ",tb1.J304504 as tb1_J304504"
        sSql &= ",tb1.J304505 as tb1_J304505"
        sSql &= ",tb1.J304506 as tb1_J304506"
        sSql &= ",tb1.J304507 as tb1_J304507"
        sSql &= ",tb1.J304508 as tb1_J304508"
        sSql &= ",tb1.J304509 as tb1_J304509"
        sSql &= ",tb1.J304701 as tb1_J304701"
        sSql &= ",tb1.J304702 as tb1_J304702"
        sSql &= ",tb1.J304703 as tb1_J304703"
        sSql &= ",tb1.J304704 as tb1_J304704"
        sSql &= ",tb1.J304705 as tb1_J304705"
        sSql &= ",tb1.J304706 as tb1_J304706"
        sSql &= ",tb1.J304707 as tb1_J304707"
        sSql &= ",tb1.J304708 as tb1_J304708"
        sSql &= ",tb1.J304709 as tb1_J304709"
        sSql &= ",tb1.J304801 as tb1_J304801"
        sSql &= ",tb1.J304802 as tb1_J304802"
        sSql &= ",tb1.J304803 as tb1_J304803"
        sSql &= ",tb1.J304804 as tb1_J304804"
        sSql &= ",tb1.J304805 as tb1_J304805"
        sSql &= ",tb1.J304806 as tb1_J304806"
        sSql &= ",tb1.J304807 as tb1_J304807"
        sSql &= ",tb1.J304808 as tb1_J304808"
        sSql &= ",tb1.J304809 as tb1_J304809"
        ' From the work table, DIV chooses the target column suffix. J0001 to J0004 and J0040 feed
        ' the text columns, and J0041 and J0044 feed the numeric ones.
        sSql &= ",tb2.DIV as tb2_DIV"
        sSql &= ",tb2.J0001 as tb2_J0001"
        sSql &= ",tb2.J0002 as tb2_J0002"
        sSql &= ",tb2.J0003 as tb2_J0003"
        sSql &= ",tb2.J0004 as tb2_J0004"
        sSql &= ",tb2.J0040 as tb2_J0040"
        sSql &= ",tb2.J0041 as tb2_J0041"
        sSql &= ",tb2.J0044 as tb2_J0044"
        sSql &= " from JISY07002 as tb1"
        ' Because of the inner join, tb1 rows with no JISY07WK row for the same NENDO, TCD and HCD
        ' are not written. One tb1 row can join several work rows with different DIV values, and
        ' each of these produces its own UPDATE of a different suffix on the same PKSEQ.
        sSql &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' Same scope rules as J06001更32: gikbn1 = 0 limits the update to InsurerNumber, and gikbn1
        ' = 1 limits it to insurers whose 保険者マスタ SEL is 1.
        sSql &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        sSql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        sSql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        sSql &= "  and   " & gikbn1.ToString() & " = 0) or ( "
        sSql &= "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " 'ADD 2016/08/24 保険者マスタSELが選択された場合でも更新されない不具合修正
        sSql &= " = 1 " 'ADD 2016/08/24 保険者マスタSELが選択された場合でも更新されない不具合修正
        sSql &= " and   " & gikbn1.ToString() & "= 1)) "
        sSql &= "and  tb1.NENDO = tb2.NENDO "
        sSql &= " and  tb1.TCD = tb2.TCD "
        sSql &= " and  tb1.HCD = tb2.HCD "
        sSql &= " and  tb1.DIV = 00 " 'ADD 2016/06/10 
        ' Caps the suffix, because the suffixed columns selected above run from 01 to 09. Only the
        ' upper bound is filtered here.
        sSql &= " and  tb2.DIV <= 9"

        Try
            'SQL文の実行
            myAdapter = _database.ExecuteSql2(sSql)
            If myAdapter.HasRows = True Then
                While myAdapter.Read = True
                    ' The reader value is converted implicitly to Integer, which Option Strict Off
                    ' permits. A DBNull here would throw and reach the Catch block.
                    Dim naibuu As Integer = myAdapter("tb2_DIV")
                    Dim sSql2 As String

                    sSql2 = "UPDATE JISY07002 SET "


                    ' The suffix comes from the work row's DIV, formatted as two digits: DIV 3
                    ' gives "03", so this sets J300103. Text values are wrapped in quotes with any
                    ' apostrophe doubled, so it's is written as 'it''s' and the quote does not end
                    ' the literal early.
                    sSql2 += " J3001" & naibuu.ToString("d2") & "='" + myAdapter("tb2_J0001").ToString().Replace("'", "''") + "'"
                    sSql2 += ",J3002" & naibuu.ToString("d2") & "='" + myAdapter("tb2_J0002").ToString().Replace("'", "''") + "'"
                    sSql2 += ",J3003" & naibuu.ToString("d2") & "='" + myAdapter("tb2_J0003").ToString().Replace("'", "''") + "'"
                    sSql2 += ",J3004" & naibuu.ToString("d2") & "='" + myAdapter("tb2_J0004").ToString().Replace("'", "''") + "'"
                    sSql2 += ",J3040" & naibuu.ToString("d2") & "='" + myAdapter("tb2_J0040").ToString().Replace("'", "''") + "'"
                    ' J0041 and J0044 are written unquoted, using their default string form, so
                    ' they must hold numeric values for the statement to be valid.
                    sSql2 += ",J3041" & naibuu.ToString("d2") & "=" & myAdapter("tb2_J0041")
                    sSql2 += ",J3044" & naibuu.ToString("d2") & "=" & myAdapter("tb2_J0044")

                    ' J3045xx is the product of J0041 and J0044, late-bound under Option Strict
                    ' Off and converted to Decimal. It is passed to _common.Round with 0 digits
                    ' and ROUND_DOWN. The custom format has no decimal part and no group
                    ' separator, so 1234 prints as 1234 rather than 1,234, and the trailing 0
                    ' placeholder makes a zero print as 0 instead of an empty string.
                    sSql2 &= ",J3045" & naibuu.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(CDec(myAdapter("tb2_J0041") * myAdapter("tb2_J0044")), 0, enmRoundType.ROUND_DOWN))

                    ' The update is keyed on the tb1 primary key, so only the joined JISY07002 row
                    ' changes; the JISY07WK row itself is never modified.
                    sSql2 += " where PKSEQ = " & myAdapter("tb1_PKSEQ") & ";"

                    'SQL文の実行
                    _database.ExecuteSql(sSql2)

                End While
            End If
            ' Reached only when every joined row has been written; an exception leaves earlier
            ' updates in place and skips this.
            J06001更33 = True
        Catch ex As Exception
            ' Same wrapping as J06001更32, with the method name prefixed and the cause kept as
            ' InnerException.
            Throw New Exception("J06001更33 " & ex.Message, ex)
        Finally
            ' Releases the reader whether the loop completed or an exception was rethrown.
            If myAdapter IsNot Nothing Then
                myAdapter.Dispose()
            End If
        End Try


    End Function

#End Region


End Class
