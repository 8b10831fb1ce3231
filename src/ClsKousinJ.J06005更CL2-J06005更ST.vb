' Resets and renumbers rows in two tables through the class's _database helper. Both routines
' follow the same pattern: build a SELECT as text, open a reader with ExecuteSql2, then issue one
' UPDATE per row with ExecuteSql while the reader is still open. J06005更CL2 picks rows of
' JISY07002A for the current FiscalYear, PrefectureNumber and HCD range, filtered by gikbn1, and
' blanks or zeroes a fixed block of J3 and J4 columns in each row by PKSEQ. J06005更ST walks
' JISY07WK in HCD order and writes a running per-HCD sequence number into DIV, keyed by CHKKEY.
' Both return True once the loop finishes and rethrow any error wrapped with the routine name.
' Option Strict Off lets reader values, which are Object, be compared with and assigned to Integer
' variables without explicit casts, as J06005更ST does with HCD.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '**********************************************************************************
    '処理名 J06005更CL2（日決の中で一時的に更新するもの）
    '　功 CL用
    '機能説明 
    '　日決
    '**********************************************************************************
    Public Function J06005更CL2(ByVal gikbn1 As Integer) As Boolean
        ' Reader over the selected rows, declared outside the Try so that the Finally block can
        ' dispose it however the method exits.
        Dim SQLﾀﾞ As OdbcDataReader

        ' Set to Nothing up front so that, if ExecuteSql2 throws before assigning it, the Finally
        ' check sees Nothing and skips Dispose.
        SQLﾀﾞ = Nothing
        ' The result stays False until the whole loop has finished. On an error the method throws
        ' instead, so callers get either True or an exception.
        J06005更CL2 = False
        'WHERE
        'gkbn1 
        '0：補険者のみ
        '1: 市町に公費優先の保険登録
        'パラメータを編集する
        '変数初期化
        Dim SQL As String = "select "
        ' The select list repeats the columns that the UPDATE below resets, but only tb1_PKSEQ is
        ' read back from each row, as the key for that UPDATE.
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J300101 as tb1_J300101"
        SQL = SQL & ",tb1.J300102 as tb1_J300102"
        SQL = SQL & ",tb1.J300103 as tb1_J300103"
        SQL = SQL & ",tb1.J300104 as tb1_J300104"
        SQL = SQL & ",tb1.J300105 as tb1_J300105"
        SQL = SQL & ",tb1.J300106 as tb1_J300106"
        SQL = SQL & ",tb1.J300107 as tb1_J300107"
        SQL = SQL & ",tb1.J300108 as tb1_J300108"
        SQL = SQL & ",tb1.J300109 as tb1_J300109"
        SQL = SQL & ",tb1.J300201 as tb1_J300201"
        SQL = SQL & ",tb1.J300202 as tb1_J300202"
        SQL = SQL & ",tb1.J300203 as tb1_J300203"
        SQL = SQL & ",tb1.J300204 as tb1_J300204"
        SQL = SQL & ",tb1.J300205 as tb1_J300205"
        SQL = SQL & ",tb1.J300206 as tb1_J300206"
        SQL = SQL & ",tb1.J300207 as tb1_J300207"
        SQL = SQL & ",tb1.J300208 as tb1_J300208"
        SQL = SQL & ",tb1.J300209 as tb1_J300209"
        SQL = SQL & ",tb1.J300301 as tb1_J300301"
        SQL = SQL & ",tb1.J300302 as tb1_J300302"
        SQL = SQL & ",tb1.J300303 as tb1_J300303"
        SQL = SQL & ",tb1.J300304 as tb1_J300304"
        SQL = SQL & ",tb1.J300305 as tb1_J300305"
        SQL = SQL & ",tb1.J300306 as tb1_J300306"
        SQL = SQL & ",tb1.J300307 as tb1_J300307"
        SQL = SQL & ",tb1.J300308 as tb1_J300308"
        SQL = SQL & ",tb1.J300309 as tb1_J300309"
        SQL = SQL & ",tb1.J300401 as tb1_J300401"
        SQL = SQL & ",tb1.J300402 as tb1_J300402"
        SQL = SQL & ",tb1.J300403 as tb1_J300403"
        SQL = SQL & ",tb1.J300404 as tb1_J300404"
        SQL = SQL & ",tb1.J300405 as tb1_J300405"
        SQL = SQL & ",tb1.J300406 as tb1_J300406"
        SQL = SQL & ",tb1.J300407 as tb1_J300407"
        SQL = SQL & ",tb1.J300408 as tb1_J300408"
        SQL = SQL & ",tb1.J300409 as tb1_J300409"
        SQL = SQL & ",tb1.J304001 as tb1_J304001"
        SQL = SQL & ",tb1.J304002 as tb1_J304002"
        SQL = SQL & ",tb1.J304003 as tb1_J304003"
        SQL = SQL & ",tb1.J304004 as tb1_J304004"
        SQL = SQL & ",tb1.J304005 as tb1_J304005"
        SQL = SQL & ",tb1.J304006 as tb1_J304006"
        SQL = SQL & ",tb1.J304007 as tb1_J304007"
        SQL = SQL & ",tb1.J304008 as tb1_J304008"
        SQL = SQL & ",tb1.J304009 as tb1_J304009"
        SQL = SQL & ",tb1.J304101 as tb1_J304101"
        SQL = SQL & ",tb1.J304102 as tb1_J304102"
        SQL = SQL & ",tb1.J304103 as tb1_J304103"
        SQL = SQL & ",tb1.J304104 as tb1_J304104"
        SQL = SQL & ",tb1.J304105 as tb1_J304105"
        SQL = SQL & ",tb1.J304106 as tb1_J304106"
        SQL = SQL & ",tb1.J304107 as tb1_J304107"
        SQL = SQL & ",tb1.J304108 as tb1_J304108"
        SQL = SQL & ",tb1.J304109 as tb1_J304109"
        SQL = SQL & ",tb1.J304401 as tb1_J304401"
        SQL = SQL & ",tb1.J304402 as tb1_J304402"
        SQL = SQL & ",tb1.J304403 as tb1_J304403"
        SQL = SQL & ",tb1.J304404 as tb1_J304404"
        SQL = SQL & ",tb1.J304405 as tb1_J304405"
        SQL = SQL & ",tb1.J304406 as tb1_J304406"
        SQL = SQL & ",tb1.J304407 as tb1_J304407"
        SQL = SQL & ",tb1.J304408 as tb1_J304408"
        SQL = SQL & ",tb1.J304409 as tb1_J304409"
        SQL = SQL & ",tb1.J304501 as tb1_J304501"
        SQL = SQL & ",tb1.J304502 as tb1_J304502"
        SQL = SQL & ",tb1.J304503 as tb1_J304503"
        SQL = SQL & ",tb1.J304504 as tb1_J304504"
        SQL = SQL & ",tb1.J304505 as tb1_J304505"
        SQL = SQL & ",tb1.J304506 as tb1_J304506"
        SQL = SQL & ",tb1.J304507 as tb1_J304507"
        SQL = SQL & ",tb1.J304508 as tb1_J304508"
        SQL = SQL & ",tb1.J304509 as tb1_J304509"
        SQL = SQL & ",tb1.J400101 as tb1_J400101"
        SQL = SQL & ",tb1.J400102 as tb1_J400102"
        SQL = SQL & ",tb1.J400103 as tb1_J400103"
        SQL = SQL & ",tb1.J400104 as tb1_J400104"
        SQL = SQL & ",tb1.J400105 as tb1_J400105"
        SQL = SQL & ",tb1.J400106 as tb1_J400106"
        SQL = SQL & ",tb1.J400107 as tb1_J400107"
        SQL = SQL & ",tb1.J400108 as tb1_J400108"
        SQL = SQL & ",tb1.J400109 as tb1_J400109"
        SQL = SQL & ",tb1.J400201 as tb1_J400201"
        SQL = SQL & ",tb1.J400202 as tb1_J400202"
        SQL = SQL & ",tb1.J400203 as tb1_J400203"
        SQL = SQL & ",tb1.J400204 as tb1_J400204"
        SQL = SQL & ",tb1.J400205 as tb1_J400205"
        SQL = SQL & ",tb1.J400206 as tb1_J400206"
        SQL = SQL & ",tb1.J400207 as tb1_J400207"
        SQL = SQL & ",tb1.J400208 as tb1_J400208"
        SQL = SQL & ",tb1.J400209 as tb1_J400209"
        SQL = SQL & ",tb1.J400301 as tb1_J400301"
        SQL = SQL & ",tb1.J400302 as tb1_J400302"
        SQL = SQL & ",tb1.J400303 as tb1_J400303"
        SQL = SQL & ",tb1.J400304 as tb1_J400304"
        SQL = SQL & ",tb1.J400305 as tb1_J400305"
        SQL = SQL & ",tb1.J400306 as tb1_J400306"
        SQL = SQL & ",tb1.J400307 as tb1_J400307"
        SQL = SQL & ",tb1.J400308 as tb1_J400308"
        SQL = SQL & ",tb1.J400309 as tb1_J400309"
        SQL = SQL & ",tb1.J400401 as tb1_J400401"
        SQL = SQL & ",tb1.J400402 as tb1_J400402"
        SQL = SQL & ",tb1.J400403 as tb1_J400403"
        SQL = SQL & ",tb1.J400404 as tb1_J400404"
        SQL = SQL & ",tb1.J400405 as tb1_J400405"
        SQL = SQL & ",tb1.J400406 as tb1_J400406"
        SQL = SQL & ",tb1.J400407 as tb1_J400407"
        SQL = SQL & ",tb1.J400408 as tb1_J400408"
        SQL = SQL & ",tb1.J400409 as tb1_J400409"
        SQL = SQL & ",tb1.J404001 as tb1_J404001"
        SQL = SQL & ",tb1.J404002 as tb1_J404002"
        SQL = SQL & ",tb1.J404003 as tb1_J404003"
        SQL = SQL & ",tb1.J404004 as tb1_J404004"
        SQL = SQL & ",tb1.J404005 as tb1_J404005"
        SQL = SQL & ",tb1.J404006 as tb1_J404006"
        SQL = SQL & ",tb1.J404007 as tb1_J404007"
        SQL = SQL & ",tb1.J404008 as tb1_J404008"
        SQL = SQL & ",tb1.J404009 as tb1_J404009"
        SQL = SQL & ",tb1.J404101 as tb1_J404101"
        SQL = SQL & ",tb1.J404102 as tb1_J404102"
        SQL = SQL & ",tb1.J404103 as tb1_J404103"
        SQL = SQL & ",tb1.J404104 as tb1_J404104"
        SQL = SQL & ",tb1.J404105 as tb1_J404105"
        SQL = SQL & ",tb1.J404106 as tb1_J404106"
        SQL = SQL & ",tb1.J404107 as tb1_J404107"
        SQL = SQL & ",tb1.J404108 as tb1_J404108"
        SQL = SQL & ",tb1.J404109 as tb1_J404109"
        SQL = SQL & ",tb1.J404401 as tb1_J404401"
        SQL = SQL & ",tb1.J404402 as tb1_J404402"
        SQL = SQL & ",tb1.J404403 as tb1_J404403"
        SQL = SQL & ",tb1.J404404 as tb1_J404404"
        SQL = SQL & ",tb1.J404405 as tb1_J404405"
        SQL = SQL & ",tb1.J404406 as tb1_J404406"
        SQL = SQL & ",tb1.J404407 as tb1_J404407"
        SQL = SQL & ",tb1.J404408 as tb1_J404408"
        SQL = SQL & ",tb1.J404409 as tb1_J404409"
        SQL = SQL & ",tb1.J404501 as tb1_J404501"
        SQL = SQL & ",tb1.J404502 as tb1_J404502"
        SQL = SQL & ",tb1.J404503 as tb1_J404503"
        SQL = SQL & ",tb1.J404504 as tb1_J404504"
        SQL = SQL & ",tb1.J404505 as tb1_J404505"
        SQL = SQL & ",tb1.J404506 as tb1_J404506"
        SQL = SQL & ",tb1.J404507 as tb1_J404507"
        SQL = SQL & ",tb1.J404508 as tb1_J404508"
        SQL = SQL & ",tb1.J404509 as tb1_J404509"
        SQL = SQL & " from JISY07002A as tb1"
        ' Rows must match FiscalYear as a quoted string, PrefectureNumber as a number, and HCD
        ' between 1 and 299, since 001 is a numeric literal. gikbn1 picks a branch: with 0, only
        ' rows whose HCD equals InsurerNumber qualify; with 1, only rows whose 保険者マスタ entry for
        ' the same TCD and HCD has SEL = 1. For example, gikbn1 = 0 with InsurerNumber = 12
        ' touches HCD 12 only. Any other gikbn1, such as 2, matches no row, and the method still
        ' returns True.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD" & " " & " and " & " HCD = tb1.HCD)" & "  = 1" & "  and   " & gikbn1.ToString() & "= 1))" & " " & " and " & " tb1.HCD between 001 and 299 "
        Try
            'パラメータを編集する
            SQLﾀﾞ = _database.ExecuteSql2(SQL)
            'データが存在していれば取得する
            If SQLﾀﾞ.HasRows = True Then
                'DBは存在しました
                While SQLﾀﾞ.Read()
                    ' A fresh statement is built for each row. The SET list is identical every
                    ' time; only the PKSEQ in the WHERE clause changes.
                    Dim UP_SQL As String = "UPDATE JISY07002A SET "
                    ' Columns J300101 through J300409 and J304001 through J304009 are set to an
                    ' empty string.
                    UP_SQL = UP_SQL & " J300101 = ''"
                    UP_SQL = UP_SQL & ",J300102 = ''"
                    UP_SQL = UP_SQL & ",J300103 = ''"
                    UP_SQL = UP_SQL & ",J300104 = ''"
                    UP_SQL = UP_SQL & ",J300105 = ''"
                    UP_SQL = UP_SQL & ",J300106 = ''"
                    UP_SQL = UP_SQL & ",J300107 = ''"
                    UP_SQL = UP_SQL & ",J300108 = ''"
                    UP_SQL = UP_SQL & ",J300109 = ''"
                    UP_SQL = UP_SQL & ",J300201 = ''"
                    UP_SQL = UP_SQL & ",J300202 = ''"
                    UP_SQL = UP_SQL & ",J300203 = ''"
                    UP_SQL = UP_SQL & ",J300204 = ''"
                    UP_SQL = UP_SQL & ",J300205 = ''"
                    UP_SQL = UP_SQL & ",J300206 = ''"
                    UP_SQL = UP_SQL & ",J300207 = ''"
                    UP_SQL = UP_SQL & ",J300208 = ''"
                    UP_SQL = UP_SQL & ",J300209 = ''"
                    UP_SQL = UP_SQL & ",J300301 = ''"
                    UP_SQL = UP_SQL & ",J300302 = ''"
                    UP_SQL = UP_SQL & ",J300303 = ''"
                    UP_SQL = UP_SQL & ",J300304 = ''"
                    UP_SQL = UP_SQL & ",J300305 = ''"
                    UP_SQL = UP_SQL & ",J300306 = ''"
                    UP_SQL = UP_SQL & ",J300307 = ''"
                    UP_SQL = UP_SQL & ",J300308 = ''"
                    UP_SQL = UP_SQL & ",J300309 = ''"
                    UP_SQL = UP_SQL & ",J300401 = ''"
                    UP_SQL = UP_SQL & ",J300402 = ''"
                    UP_SQL = UP_SQL & ",J300403 = ''"
                    UP_SQL = UP_SQL & ",J300404 = ''"
                    UP_SQL = UP_SQL & ",J300405 = ''"
                    UP_SQL = UP_SQL & ",J300406 = ''"
                    UP_SQL = UP_SQL & ",J300407 = ''"
                    UP_SQL = UP_SQL & ",J300408 = ''"
                    UP_SQL = UP_SQL & ",J300409 = ''"
                    UP_SQL = UP_SQL & ",J304001 = ''"
                    UP_SQL = UP_SQL & ",J304002 = ''"
                    UP_SQL = UP_SQL & ",J304003 = ''"
                    UP_SQL = UP_SQL & ",J304004 = ''"
                    UP_SQL = UP_SQL & ",J304005 = ''"
                    UP_SQL = UP_SQL & ",J304006 = ''"
                    UP_SQL = UP_SQL & ",J304007 = ''"
                    UP_SQL = UP_SQL & ",J304008 = ''"
                    UP_SQL = UP_SQL & ",J304009 = ''"
                    ' J304101–J304109, J304401–J304409 and J304501–J304509 get the number 0
                    ' instead of an empty string. Concatenating the Integer 0 appends the text 0,
                    ' so the SQL reads J304101 = 0.
                    UP_SQL = UP_SQL & ",J304101 =  " & 0
                    UP_SQL = UP_SQL & ",J304102 =  " & 0
                    UP_SQL = UP_SQL & ",J304103 =  " & 0
                    UP_SQL = UP_SQL & ",J304104 =  " & 0
                    UP_SQL = UP_SQL & ",J304105 =  " & 0
                    UP_SQL = UP_SQL & ",J304106 =  " & 0
                    UP_SQL = UP_SQL & ",J304107 =  " & 0
                    UP_SQL = UP_SQL & ",J304108 =  " & 0
                    UP_SQL = UP_SQL & ",J304109 =  " & 0
                    UP_SQL = UP_SQL & ",J304401 =  " & 0
                    UP_SQL = UP_SQL & ",J304402 =  " & 0
                    UP_SQL = UP_SQL & ",J304403 =  " & 0
                    UP_SQL = UP_SQL & ",J304404 =  " & 0
                    UP_SQL = UP_SQL & ",J304405 =  " & 0
                    UP_SQL = UP_SQL & ",J304406 =  " & 0
                    UP_SQL = UP_SQL & ",J304407 =  " & 0
                    UP_SQL = UP_SQL & ",J304408 =  " & 0
                    UP_SQL = UP_SQL & ",J304409 =  " & 0
                    UP_SQL = UP_SQL & ",J304501 =  " & 0
                    UP_SQL = UP_SQL & ",J304502 =  " & 0
                    UP_SQL = UP_SQL & ",J304503 =  " & 0
                    UP_SQL = UP_SQL & ",J304504 =  " & 0
                    UP_SQL = UP_SQL & ",J304505 =  " & 0
                    UP_SQL = UP_SQL & ",J304506 =  " & 0
                    UP_SQL = UP_SQL & ",J304507 =  " & 0
                    UP_SQL = UP_SQL & ",J304508 =  " & 0
                    UP_SQL = UP_SQL & ",J304509 =  " & 0
                    ' The J4 block mirrors the J3 block: J400101 through J400409 and J404001
                    ' through J404009 become empty strings.
                    UP_SQL = UP_SQL & ",J400101 = ''"
                    UP_SQL = UP_SQL & ",J400102 = ''"
                    UP_SQL = UP_SQL & ",J400103 = ''"
                    UP_SQL = UP_SQL & ",J400104 = ''"
                    UP_SQL = UP_SQL & ",J400105 = ''"
                    UP_SQL = UP_SQL & ",J400106 = ''"
                    UP_SQL = UP_SQL & ",J400107 = ''"
                    UP_SQL = UP_SQL & ",J400108 = ''"
                    UP_SQL = UP_SQL & ",J400109 = ''"
                    UP_SQL = UP_SQL & ",J400201 = ''"
                    UP_SQL = UP_SQL & ",J400202 = ''"
                    UP_SQL = UP_SQL & ",J400203 = ''"
                    UP_SQL = UP_SQL & ",J400204 = ''"
                    UP_SQL = UP_SQL & ",J400205 = ''"
                    UP_SQL = UP_SQL & ",J400206 = ''"
                    UP_SQL = UP_SQL & ",J400207 = ''"
                    UP_SQL = UP_SQL & ",J400208 = ''"
                    UP_SQL = UP_SQL & ",J400209 = ''"
                    UP_SQL = UP_SQL & ",J400301 = ''"
                    UP_SQL = UP_SQL & ",J400302 = ''"
                    UP_SQL = UP_SQL & ",J400303 = ''"
                    UP_SQL = UP_SQL & ",J400304 = ''"
                    UP_SQL = UP_SQL & ",J400305 = ''"
                    UP_SQL = UP_SQL & ",J400306 = ''"
                    UP_SQL = UP_SQL & ",J400307 = ''"
                    UP_SQL = UP_SQL & ",J400308 = ''"
                    UP_SQL = UP_SQL & ",J400309 = ''"
                    UP_SQL = UP_SQL & ",J400401 = ''"
                    UP_SQL = UP_SQL & ",J400402 = ''"
                    UP_SQL = UP_SQL & ",J400403 = ''"
                    UP_SQL = UP_SQL & ",J400404 = ''"
                    UP_SQL = UP_SQL & ",J400405 = ''"
                    UP_SQL = UP_SQL & ",J400406 = ''"
                    UP_SQL = UP_SQL & ",J400407 = ''"
                    UP_SQL = UP_SQL & ",J400408 = ''"
                    UP_SQL = UP_SQL & ",J400409 = ''"
                    UP_SQL = UP_SQL & ",J404001 = ''"
                    UP_SQL = UP_SQL & ",J404002 = ''"
                    UP_SQL = UP_SQL & ",J404003 = ''"
                    UP_SQL = UP_SQL & ",J404004 = ''"
                    UP_SQL = UP_SQL & ",J404005 = ''"
                    UP_SQL = UP_SQL & ",J404006 = ''"
                    UP_SQL = UP_SQL & ",J404007 = ''"
                    UP_SQL = UP_SQL & ",J404008 = ''"
                    UP_SQL = UP_SQL & ",J404009 = ''"
                    ' J404101–J404109, J404401–J404409 and J404501–J404509 become 0, matching the
                    ' numeric J3 groups above.
                    UP_SQL = UP_SQL & ",J404101 =  " & 0
                    UP_SQL = UP_SQL & ",J404102 =  " & 0
                    UP_SQL = UP_SQL & ",J404103 =  " & 0
                    UP_SQL = UP_SQL & ",J404104 =  " & 0
                    UP_SQL = UP_SQL & ",J404105 =  " & 0
                    UP_SQL = UP_SQL & ",J404106 =  " & 0
                    UP_SQL = UP_SQL & ",J404107 =  " & 0
                    UP_SQL = UP_SQL & ",J404108 =  " & 0
                    UP_SQL = UP_SQL & ",J404109 =  " & 0
                    UP_SQL = UP_SQL & ",J404401 =  " & 0
                    UP_SQL = UP_SQL & ",J404402 =  " & 0
                    UP_SQL = UP_SQL & ",J404403 =  " & 0
                    UP_SQL = UP_SQL & ",J404404 =  " & 0
                    UP_SQL = UP_SQL & ",J404405 =  " & 0
                    UP_SQL = UP_SQL & ",J404406 =  " & 0
                    UP_SQL = UP_SQL & ",J404407 =  " & 0
                    UP_SQL = UP_SQL & ",J404408 =  " & 0
                    UP_SQL = UP_SQL & ",J404409 =  " & 0
                    UP_SQL = UP_SQL & ",J404501 =  " & 0
                    UP_SQL = UP_SQL & ",J404502 =  " & 0
                    UP_SQL = UP_SQL & ",J404503 =  " & 0
                    UP_SQL = UP_SQL & ",J404504 =  " & 0
                    UP_SQL = UP_SQL & ",J404505 =  " & 0
                    UP_SQL = UP_SQL & ",J404506 =  " & 0
                    UP_SQL = UP_SQL & ",J404507 =  " & 0
                    UP_SQL = UP_SQL & ",J404508 =  " & 0
                    UP_SQL = UP_SQL & ",J404509 =  " & 0
                    ' PKSEQ is inserted unquoted, so it must hold a numeric key. Each UPDATE then
                    ' targets only the row just read; for example, PKSEQ 1500 gives where PKSEQ =
                    ' 1500;.
                    UP_SQL += " where PKSEQ = " & SQLﾀﾞ("tb1_PKSEQ") & ";"
                    'パラメータを編集する
                    _database.ExecuteSql(UP_SQL)
                End While
                'DBは存在しました
            End If
            ' Reached only after the loop ends, including when no row matched and the loop never
            ' ran.
            J06005更CL2 = True
        Catch ex As Exception
            ' The routine name is prefixed to the message and the original exception is kept as
            ' InnerException. Updates already sent for earlier rows are not undone by this method.
            Throw New Exception("J06005更CL2 " & ex.Message, ex)
        Finally
            ' Closes the reader after success and failure alike.
            If SQLﾀﾞ IsNot Nothing Then SQLﾀﾞ.Dispose()
        End Try
    End Function
    '**********************************************************************************
    '処理名 J06005更ST（日決の中で再度データセットのもの）
    '　功 ST用
    '機能説明 
    '　日決
    '引数 なし
    '**********************************************************************************
    Public Function J06005更ST() As Boolean
        ' Reader over JISY07WK, with the same Nothing-then-dispose handling as in J06005更CL2.
        Dim SQLﾀﾞ As OdbcDataReader

        SQLﾀﾞ = Nothing
        J06005更ST = False
        'パラメータを編集する
        '変数初期化
        Dim SQL As String = "select "
        ' Only tb1_HCD and tb1_CHKKEY are read from each row below. There is no WHERE clause, so
        ' every row of JISY07WK is renumbered.
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0040 as tb1_J0040"
        SQL = SQL & ",tb1.J0041 as tb1_J0041"
        SQL = SQL & ",tb1.J0042 as tb1_J0042"
        SQL = SQL & ",tb1.J0044 as tb1_J0044"
        SQL = SQL & ",tb1.J0045 as tb1_J0045"
        SQL = SQL & " from JISY07WK as tb1"
        ' The order decides the numbering. Rows are grouped by HCD ascending; within a group, the
        ' highest J0041 comes first, with ties broken by the lowest J0001. Changing this ORDER BY
        ' changes which row gets DIV 1.
        SQL = SQL & " order by tb1.HCD ASC ,tb1.J0041 DESC ,tb1.J0001 ASC;"
        ' Position of the current row within its HCD group, counting from 1.
        Dim W_Count As Integer = 0
        ' HCD of the previous row. Starting at 0 means the first row gets count 1 either way: if
        ' its HCD is 0, the else branch gives 0 + 1; otherwise the first branch sets 1.
        Dim zenHOKENNO As Integer = 0
        Try
            'パラメータを編集する
            SQLﾀﾞ = _database.ExecuteSql2(SQL)
            'データが存在していれば取得する
            If SQLﾀﾞ.HasRows = True Then
                'DBは存在しました
                While SQLﾀﾞ.Read()
                    Dim UP_SQL As String
                    ' Late-bound comparison of the reader's Object value with an Integer, allowed
                    ' by Option Strict Off. A value that cannot convert to a number ends up in the
                    ' Catch.
                    If zenHOKENNO <> SQLﾀﾞ("tb1_HCD") Then
                        zenHOKENNO = SQLﾀﾞ("tb1_HCD")
                        ' A new HCD restarts the count. Example: HCD values 3, 3, 3, 7 in read
                        ' order give DIV 1, 2, 3, 1.
                        W_Count = 1
                    Else
                        ' The row has the same HCD as the previous one, so the position grows by
                        ' one. This relies on the ORDER BY keeping each HCD's rows together.
                        W_Count = W_Count + 1
                    End If
                    UP_SQL = "UPDATE JISY07WK SET "
                    ' DIV is written as a bare number, not a quoted string.
                    UP_SQL += " DIV =  " & W_Count.ToString()
                    ' Single quotes in CHKKEY are doubled so the value stays a valid SQL string
                    ' literal. If several rows share one CHKKEY, each UPDATE for that key hits all
                    ' of them, and the last one read sets their DIV.
                    UP_SQL += " where CHKKEY ='" & Replace(SQLﾀﾞ("tb1_CHKKEY").ToString(), "'", "''") & "';"
                    'パラメータを編集する
                    _database.ExecuteSql(UP_SQL)
                End While
                'DBは存在しました
            End If
            ' Set after all rows are renumbered, or straight away if JISY07WK is empty.
            J06005更ST = True
        Catch ex As Exception
            ' Wrapped with the routine name, keeping the original as InnerException. DIV values
            ' already written are not undone by this method.
            Throw New Exception("J06005更ST " & ex.Message, ex)
        Finally
            ' Disposes the reader on every exit path, including after an exception.
            If SQLﾀﾞ IsNot Nothing Then SQLﾀﾞ.Dispose()
        End Try
    End Function
End Class
