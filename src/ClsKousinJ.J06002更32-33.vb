' Clears and then refills one fiscal year's monthly slot columns in JISY07002 for a prefecture,
' using rows from JISY07WK. J06002更32 blanks or zeroes the J3001xx–J3004xx, J3040xx, J3041xx,
' J3044xx and J3045xx slots (xx = 01–09) on every matching DIV 1 row. J06002更33 then writes each
' JISY07WK row into the slot chosen by its own DIV. Both methods use the same row filter, built
' from the shared FiscalYear, PrefectureNumber and InsurerNumber members and the gikbn1 argument.
' Calling 更32 before 更33 removes values from slots that no work row fills again.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Reads the JISY07002 rows that pass the filter and sends one UPDATE per row, keyed by PKSEQ.
    ''' Text slots are set to '' and numeric slots to 0. Either returns True or throws.
    ''' </summary>
    Public Function J06002更32(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when the query
        ' fails.
        Dim drd As OdbcDataReader = Nothing
        ' RET only becomes True after the whole loop finishes. Because the Catch rethrows, False
        ' is never actually returned.
        Dim RET As Boolean = False
        Dim SQL As String
        ' The row's PKSEQ is the only value the loop below reads back from this select.
        SQL = "select "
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
        SQL = SQL & ",tb1.J304201 as tb1_J304201"
        SQL = SQL & ",tb1.J304202 as tb1_J304202"
        SQL = SQL & ",tb1.J304203 as tb1_J304203"
        SQL = SQL & ",tb1.J304204 as tb1_J304204"
        SQL = SQL & ",tb1.J304205 as tb1_J304205"
        SQL = SQL & ",tb1.J304206 as tb1_J304206"
        SQL = SQL & ",tb1.J304207 as tb1_J304207"
        SQL = SQL & ",tb1.J304208 as tb1_J304208"
        SQL = SQL & ",tb1.J304209 as tb1_J304209"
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
        SQL = SQL & ",tb1.J304701 as tb1_J304701"
        SQL = SQL & ",tb1.J304702 as tb1_J304702"
        SQL = SQL & ",tb1.J304703 as tb1_J304703"
        SQL = SQL & ",tb1.J304704 as tb1_J304704"
        SQL = SQL & ",tb1.J304705 as tb1_J304705"
        SQL = SQL & ",tb1.J304706 as tb1_J304706"
        SQL = SQL & ",tb1.J304707 as tb1_J304707"
        SQL = SQL & ",tb1.J304708 as tb1_J304708"
        SQL = SQL & ",tb1.J304709 as tb1_J304709"
        SQL = SQL & ",tb1.J304801 as tb1_J304801"
        SQL = SQL & ",tb1.J304802 as tb1_J304802"
        SQL = SQL & ",tb1.J304803 as tb1_J304803"
        SQL = SQL & ",tb1.J304804 as tb1_J304804"
        SQL = SQL & ",tb1.J304805 as tb1_J304805"
        SQL = SQL & ",tb1.J304806 as tb1_J304806"
        SQL = SQL & ",tb1.J304807 as tb1_J304807"
        SQL = SQL & ",tb1.J304808 as tb1_J304808"
        SQL = SQL & ",tb1.J304809 as tb1_J304809"

        SQL = SQL & " from JISY07002 as tb1"

        ' NENDO is compared as a quoted string literal, while TCD and HCD below are written into
        ' the SQL as bare numbers.
        SQL = SQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        SQL = SQL & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        SQL = SQL & " and  ("
        ' gikbn1 is pasted into the SQL as a literal, so each branch reduces to a constant test.
        ' With gikbn1 = 0 the first branch becomes "0 = 0" and only rows for InsurerNumber pass.
        ' With 1, only the second branch can hold. Any other value makes both false, so no rows
        ' match and the method still returns True.
        SQL = SQL & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0" & ")"
        ' With gikbn1 = 1, a row passes when its insurer's 保険者マスタ entry, found by the same TCD and
        ' HCD, has SEL = 1. If there is no master entry, the subquery yields NULL, the comparison
        ' is not true, and the row is left out.
        SQL = SQL & " or " & "( (select SEL " & "from 保険者マスタ where  TCD = tb1.TCD " & " and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)"
        SQL = SQL & ") "
        '保険者へ(1)のとき他府県も保険者のデータをクリア
        SQL = SQL & " and  tb1.DIV = 01 "

        Try
            ' ExecuteSql2 returns the reader for the select, and the updates below run while it is
            ' still open.
            drd = CType(_database.ExecuteSql2(SQL), OdbcDataReader)
            ' If there are no matching rows, no updates run and the method goes straight to RET =
            ' True.
            If drd.HasRows = True Then
                While drd.Read

                    '前のレコードを消す
                    SQL = "UPDATE JISY07002 SET "
                    ' The text slots J3001xx–J3004xx and J3040xx (xx = 01–09) are emptied. These
                    ' are the same string columns that J06002更33 fills.
                    SQL = SQL & " J300101 = " & "''"
                    SQL = SQL & ",J300102 = " & "''"
                    SQL = SQL & ",J300103 = " & "''"
                    SQL = SQL & ",J300104 = " & "''"
                    SQL = SQL & ",J300105 = " & "''"
                    SQL = SQL & ",J300106 = " & "''"
                    SQL = SQL & ",J300107 = " & "''"
                    SQL = SQL & ",J300108 = " & "''"
                    SQL = SQL & ",J300109 = " & "''"
                    SQL = SQL & ",J300201 = " & "''"
                    SQL = SQL & ",J300202 = " & "''"
                    SQL = SQL & ",J300203 = " & "''"
                    SQL = SQL & ",J300204 = " & "''"
                    SQL = SQL & ",J300205 = " & "''"
                    SQL = SQL & ",J300206 = " & "''"
                    SQL = SQL & ",J300207 = " & "''"
                    SQL = SQL & ",J300208 = " & "''"
                    SQL = SQL & ",J300209 = " & "''"
                    SQL = SQL & ",J300301 = " & "''"
                    SQL = SQL & ",J300302 = " & "''"
                    SQL = SQL & ",J300303 = " & "''"
                    SQL = SQL & ",J300304 = " & "''"
                    SQL = SQL & ",J300305 = " & "''"
                    SQL = SQL & ",J300306 = " & "''"
                    SQL = SQL & ",J300307 = " & "''"
                    SQL = SQL & ",J300308 = " & "''"
                    SQL = SQL & ",J300309 = " & "''"
                    SQL = SQL & ",J300401 = " & "''"
                    SQL = SQL & ",J300402 = " & "''"
                    SQL = SQL & ",J300403 = " & "''"
                    SQL = SQL & ",J300404 = " & "''"
                    SQL = SQL & ",J300405 = " & "''"
                    SQL = SQL & ",J300406 = " & "''"
                    SQL = SQL & ",J300407 = " & "''"
                    SQL = SQL & ",J300408 = " & "''"
                    SQL = SQL & ",J300409 = " & "''"
                    SQL = SQL & ",J304001 = " & "''"
                    SQL = SQL & ",J304002 = " & "''"
                    SQL = SQL & ",J304003 = " & "''"
                    SQL = SQL & ",J304004 = " & "''"
                    SQL = SQL & ",J304005 = " & "''"
                    SQL = SQL & ",J304006 = " & "''"
                    SQL = SQL & ",J304007 = " & "''"
                    SQL = SQL & ",J304008 = " & "''"
                    SQL = SQL & ",J304009 = " & "''"

                    ' The numeric slots J3041xx, J3044xx and J3045xx for 01–09 are reset to 0. The
                    ' " " & 0 pieces render as " 0" in the statement.
                    SQL = SQL & ",J304101 = " & " " & 0
                    SQL = SQL & ",J304102 = " & " " & 0
                    SQL = SQL & ",J304103 = " & " " & 0
                    SQL = SQL & ",J304104 = " & " " & 0
                    SQL = SQL & ",J304105 = " & " " & 0
                    SQL = SQL & ",J304106 = " & " " & 0
                    SQL = SQL & ",J304107 = " & " " & 0
                    SQL = SQL & ",J304108 = " & " " & 0
                    SQL = SQL & ",J304109 = " & " " & 0
                    SQL = SQL & ",J304401 = " & " " & 0
                    SQL = SQL & ",J304402 = " & " " & 0
                    SQL = SQL & ",J304403 = " & " " & 0
                    SQL = SQL & ",J304404 = " & " " & 0
                    SQL = SQL & ",J304405 = " & " " & 0
                    SQL = SQL & ",J304406 = " & " " & 0
                    SQL = SQL & ",J304407 = " & " " & 0
                    SQL = SQL & ",J304408 = " & " " & 0
                    SQL = SQL & ",J304409 = " & " " & 0
                    SQL = SQL & ",J304501 = " & " " & 0
                    SQL = SQL & ",J304502 = " & " " & 0
                    SQL = SQL & ",J304503 = " & " " & 0
                    SQL = SQL & ",J304504 = " & " " & 0
                    SQL = SQL & ",J304505 = " & " " & 0
                    SQL = SQL & ",J304506 = " & " " & 0
                    SQL = SQL & ",J304507 = " & " " & 0
                    SQL = SQL & ",J304508 = " & " " & 0
                    SQL = SQL & ",J304509 = " & " " & 0
                    ' PKSEQ identifies the single row to reset, so every row the reader returns
                    ' gets its own UPDATE statement.
                    SQL += " where PKSEQ = " & drd("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)

                End While
            End If
            ' Reached only when every UPDATE ran without throwing.
            RET = True
        Catch ex As Exception
            ' The method name is put before the message, and the original exception is kept as the
            ' inner exception for the caller.
            Throw New Exception("J06002更32 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both the success path and the exception path.
            If drd IsNot Nothing Then drd.Dispose()
        End Try

        ' Always True at this point.
        Return RET
    End Function

    '更新処理
    Public Function J06002更33(ByVal gikbn1 As Integer) As Boolean
        ' Joins each filtered JISY07002 row to its JISY07WK rows on NENDO, TCD and HCD. Each work
        ' row's DIV picks the two-digit column suffix its values are written into, and a rounded
        ' product of two of its fields is stored as well. Either returns True or throws.
        Dim drd As OdbcDataReader = Nothing
        Dim RET As Boolean = False

        Dim SQL As String
        SQL = "select "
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
        SQL = SQL & ",tb1.J304201 as tb1_J304201"
        SQL = SQL & ",tb1.J304202 as tb1_J304202"
        SQL = SQL & ",tb1.J304203 as tb1_J304203"
        SQL = SQL & ",tb1.J304204 as tb1_J304204"
        SQL = SQL & ",tb1.J304205 as tb1_J304205"
        SQL = SQL & ",tb1.J304206 as tb1_J304206"
        SQL = SQL & ",tb1.J304207 as tb1_J304207"
        SQL = SQL & ",tb1.J304208 as tb1_J304208"
        SQL = SQL & ",tb1.J304209 as tb1_J304209"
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
        SQL = SQL & ",tb1.J304701 as tb1_J304701"
        SQL = SQL & ",tb1.J304702 as tb1_J304702"
        SQL = SQL & ",tb1.J304703 as tb1_J304703"
        SQL = SQL & ",tb1.J304704 as tb1_J304704"
        SQL = SQL & ",tb1.J304705 as tb1_J304705"
        SQL = SQL & ",tb1.J304706 as tb1_J304706"
        SQL = SQL & ",tb1.J304707 as tb1_J304707"
        SQL = SQL & ",tb1.J304708 as tb1_J304708"
        SQL = SQL & ",tb1.J304709 as tb1_J304709"
        SQL = SQL & ",tb1.J304801 as tb1_J304801"
        SQL = SQL & ",tb1.J304802 as tb1_J304802"
        SQL = SQL & ",tb1.J304803 as tb1_J304803"
        SQL = SQL & ",tb1.J304804 as tb1_J304804"
        SQL = SQL & ",tb1.J304805 as tb1_J304805"
        SQL = SQL & ",tb1.J304806 as tb1_J304806"
        SQL = SQL & ",tb1.J304807 as tb1_J304807"
        SQL = SQL & ",tb1.J304808 as tb1_J304808"
        SQL = SQL & ",tb1.J304809 as tb1_J304809"

        ' These work-table columns are the values copied into the tb1 slot. tb2.DIV chooses which
        ' slot.
        SQL = SQL & ",tb2.DIV as tb2_DIV"
        SQL = SQL & ",tb2.J0001 as tb2_J0001"
        SQL = SQL & ",tb2.J0002 as tb2_J0002"
        SQL = SQL & ",tb2.J0003 as tb2_J0003"
        SQL = SQL & ",tb2.J0004 as tb2_J0004"
        SQL = SQL & ",tb2.J0040 as tb2_J0040"
        SQL = SQL & ",tb2.J0041 as tb2_J0041"
        SQL = SQL & ",tb2.J0044 as tb2_J0044"

        SQL = SQL & " from JISY07002 as tb1"
        ' The inner join leaves out any JISY07002 row that has no JISY07WK row with the same year,
        ' prefecture and insurer, so such rows keep whatever J06002更32 left in them.
        SQL = SQL & " inner join JISY07WK as tb2" & " on tb1.NENDO = " & " tb2.NENDO and tb1.TCD = " & " tb2.TCD and tb1.HCD = " & " tb2.HCD"
        SQL = SQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        SQL = SQL & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "

        SQL = SQL & " and  ("
        ' This is the same gikbn1 filter as in J06002更32, so both methods work on the same set of
        ' tb1 rows.
        SQL = SQL & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0" & ")"
        SQL = SQL & " or " & "( (select SEL " & "from 保険者マスタ where  TCD = tb1.TCD " & " and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)"
        SQL = SQL & ")"

        ' The join keys are repeated here. tb2.DIV <= 9 caps the suffix at 09, the highest slot
        ' that J06002更32 clears.
        SQL = SQL & " and  tb1.NENDO = tb2.NENDO " & " and  tb1.TCD = tb2.TCD " & " and  tb1.HCD = tb2.HCD " & " and  tb1.DIV = 01 " & " and  tb2.DIV <= 9"

        Try
            drd = CType(_database.ExecuteSql2(SQL), OdbcDataReader)
            If drd.HasRows = True Then
                While drd.Read
                    ' siki2 becomes the column suffix through ToString("d2"). For example, DIV 3
                    ' gives "03", so the work row fills J300103, J300203, J300303, J300403,
                    ' J304003, J304103, J304403 and J304503.
                    Dim siki2 As Integer = drd("tb2_DIV")
                    'ﾚｺｰﾄﾞが複数かもしれない
                    SQL = "UPDATE JISY07002 SET "
                    ' The text values are wrapped in quotes, and each embedded single quote is
                    ' doubled so the SQL literal stays well formed.
                    SQL += " J3001" & siki2.ToString("d2") & "='" + drd("tb2_J0001").ToString().Replace("'", "''") + "'"
                    SQL += ",J3002" & siki2.ToString("d2") & "='" + drd("tb2_J0002").ToString().Replace("'", "''") + "'"
                    SQL += ",J3003" & siki2.ToString("d2") & "='" + drd("tb2_J0003").ToString().Replace("'", "''") + "'"
                    SQL += ",J3004" & siki2.ToString("d2") & "='" + drd("tb2_J0004").ToString().Replace("'", "''") + "'"
                    SQL += ",J3040" & siki2.ToString("d2") & "='" + drd("tb2_J0040").ToString().Replace("'", "''") + "'"
                    ' J0041 and J0044 are put into the SQL unquoted, as their raw string form, so
                    ' they must already be valid numeric literals.
                    SQL += ",J3041" & siki2.ToString("d2") & "=" & drd("tb2_J0041")
                    SQL += ",J3044" & siki2.ToString("d2") & "=" & drd("tb2_J0044")
                    ' J3045xx gets the product of J0041 and J0044, passed through _common.Round
                    ' with 0 digits and ROUND_DOWN. It is then formatted with "###########0",
                    ' which gives plain digits with no group separators and "0" for zero. For
                    ' example, J0041 = 3 and J0044 = 1250 give 3750. With Option Strict Off, the
                    ' multiplication is done late-bound on the reader's object values.
                    SQL = SQL & ",J3045" & siki2.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(drd("tb2_J0041") * drd("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' PKSEQ ties the update to the tb1 row of this joined result. Because of the
                    ' join, the same PKSEQ can appear on several reader rows.
                    SQL += " where PKSEQ = " & drd("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                End While
            End If
            ' Set only after every slot update has run without throwing.
            RET = True
        Catch ex As Exception
            ' Wrapped with the method name in the same way as J06002更32. This rethrow is why the
            ' method never returns False.
            Throw New Exception("J06002更33 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If drd IsNot Nothing Then drd.Dispose()
        End Try

        ' Always True here.
        Return RET
    End Function

End Class
