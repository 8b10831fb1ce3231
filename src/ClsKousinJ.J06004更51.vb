' Recalculates six derived columns of JISY07001 for the current FiscalYear and PrefectureNumber,
' restricted to DIV 03 and HCD 1 to 299, either for one insurer or for every insurer flagged in
' 保険者マスタ, as chosen by gikbn1. Each selected row gets two net counts from JISY0923 through Refer2,
' plus two nine-column sums of its own values, and the results are written back to that row by
' PKSEQ. The reader stays open while each UPDATE is sent through _database.ExecuteSql, so the
' database layer must allow a second command while a reader is active. Any failure is rethrown
' with the method name in front.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 「0904差額計算_#034_新旧」更新処理
    ''' </summary>
    Public Function J06004更51(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim dr As OdbcDataReader = Nothing
        ' Because the Catch always rethrows, a normal return always carries True, and False is
        ' never returned.
        Dim RtnBln As Boolean = False
        Dim Sql As String = ""
        '----------------------------------------------------------------
        'JISY07001,JISY0923から参照項目を取得して
        'JISY07001を更新する
        '  作成　2014/01/08
        '   更新処理
        '   　１．JISY07001
        '----------------------------------------------------------------
        ''SQL生成
        Sql = "select "
        ' Each column gets a tb1_ alias, and the loop reads values only by these aliased names, so
        ' renaming an alias here means changing the matching dr(...) lookup.
        Sql += " tb1.PKSEQ as tb1_PKSEQ"
        Sql += ",tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.TUKI as tb1_TUKI"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.DIV as tb1_DIV"
        Sql += ",tb1.CHKKEY as tb1_CHKKEY"
        Sql += ",tb1.J2021 as tb1_J2021"
        Sql += ",tb1.J2031 as tb1_J2031"
        Sql += ",tb1.J200101 as tb1_J200101"
        Sql += ",tb1.J200102 as tb1_J200102"
        Sql += ",tb1.J200103 as tb1_J200103"
        Sql += ",tb1.J200104 as tb1_J200104"
        Sql += ",tb1.J200105 as tb1_J200105"
        Sql += ",tb1.J200106 as tb1_J200106"
        Sql += ",tb1.J200107 as tb1_J200107"
        Sql += ",tb1.J200108 as tb1_J200108"
        Sql += ",tb1.J200109 as tb1_J200109"
        Sql += ",tb1.J200201 as tb1_J200201"
        Sql += ",tb1.J200202 as tb1_J200202"
        Sql += ",tb1.J200203 as tb1_J200203"
        Sql += ",tb1.J200204 as tb1_J200204"
        Sql += ",tb1.J200205 as tb1_J200205"
        Sql += ",tb1.J200206 as tb1_J200206"
        Sql += ",tb1.J200207 as tb1_J200207"
        Sql += ",tb1.J200208 as tb1_J200208"
        Sql += ",tb1.J200209 as tb1_J200209"
        Sql += ",tb1.J200301 as tb1_J200301"
        Sql += ",tb1.J200302 as tb1_J200302"
        Sql += ",tb1.J200303 as tb1_J200303"
        Sql += ",tb1.J200304 as tb1_J200304"
        Sql += ",tb1.J200305 as tb1_J200305"
        Sql += ",tb1.J200306 as tb1_J200306"
        Sql += ",tb1.J200307 as tb1_J200307"
        Sql += ",tb1.J200308 as tb1_J200308"
        Sql += ",tb1.J200309 as tb1_J200309"
        Sql += ",tb1.J200401 as tb1_J200401"
        Sql += ",tb1.J200402 as tb1_J200402"
        Sql += ",tb1.J200403 as tb1_J200403"
        Sql += ",tb1.J200404 as tb1_J200404"
        Sql += ",tb1.J200405 as tb1_J200405"
        Sql += ",tb1.J200406 as tb1_J200406"
        Sql += ",tb1.J200407 as tb1_J200407"
        Sql += ",tb1.J200408 as tb1_J200408"
        Sql += ",tb1.J200409 as tb1_J200409"
        Sql += ",tb1.J204001 as tb1_J204001"
        Sql += ",tb1.J204002 as tb1_J204002"
        Sql += ",tb1.J204003 as tb1_J204003"
        Sql += ",tb1.J204004 as tb1_J204004"
        Sql += ",tb1.J204005 as tb1_J204005"
        Sql += ",tb1.J204006 as tb1_J204006"
        Sql += ",tb1.J204007 as tb1_J204007"
        Sql += ",tb1.J204008 as tb1_J204008"
        Sql += ",tb1.J204009 as tb1_J204009"
        Sql += ",tb1.J204101 as tb1_J204101"
        Sql += ",tb1.J204102 as tb1_J204102"
        Sql += ",tb1.J204103 as tb1_J204103"
        Sql += ",tb1.J204104 as tb1_J204104"
        Sql += ",tb1.J204105 as tb1_J204105"
        Sql += ",tb1.J204106 as tb1_J204106"
        Sql += ",tb1.J204107 as tb1_J204107"
        Sql += ",tb1.J204108 as tb1_J204108"
        Sql += ",tb1.J204109 as tb1_J204109"
        Sql += ",tb1.J204401 as tb1_J204401"
        Sql += ",tb1.J204402 as tb1_J204402"
        Sql += ",tb1.J204403 as tb1_J204403"
        Sql += ",tb1.J204404 as tb1_J204404"
        Sql += ",tb1.J204405 as tb1_J204405"
        Sql += ",tb1.J204406 as tb1_J204406"
        Sql += ",tb1.J204407 as tb1_J204407"
        Sql += ",tb1.J204408 as tb1_J204408"
        Sql += ",tb1.J204409 as tb1_J204409"
        Sql += ",tb1.J204501 as tb1_J204501"
        Sql += ",tb1.J204502 as tb1_J204502"
        Sql += ",tb1.J204503 as tb1_J204503"
        Sql += ",tb1.J204504 as tb1_J204504"
        Sql += ",tb1.J204505 as tb1_J204505"
        Sql += ",tb1.J204506 as tb1_J204506"
        Sql += ",tb1.J204507 as tb1_J204507"
        Sql += ",tb1.J204508 as tb1_J204508"
        Sql += ",tb1.J204509 as tb1_J204509"
        Sql += ",tb1.J2201 as tb1_J2201"
        Sql += ",tb1.J2205 as tb1_J2205"
        Sql += ",tb1.J2211 as tb1_J2211"
        Sql += ",tb1.J2215 as tb1_J2215"
        Sql += " from JISY07001 as tb1"
        ' gikbn1 picks the branch: with 0, only the row whose HCD equals InsurerNumber matches;
        ' with 1, every HCD whose SEL in 保険者マスタ is 1 for the same TCD and HCD matches; any other
        ' value matches nothing. FiscalYear is quoted as text, while PrefectureNumber,
        ' InsurerNumber and gikbn1 are inlined as numbers.
        Sql += "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
                " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))" & "  and " & " tb1.HCD between 001 and 299 " & " and " & " tb1.DIV = 03 "
        Try
            ' The returned reader is walked row by row while updates run, and it is only released
            ' in Finally.
            dr = _database.ExecuteSql2(Sql)
            ' With no matching rows the loop is skipped and the method still returns True without
            ' updating anything.
            If dr.HasRows = True Then
                While dr.Read
                    Dim WorkNENDO As Date = dr("tb1_NENDO")
                    '被保険者数等調("J0011","J0015","J0031","J0035")を参照
                    '被保険者数等調("J0051","J0055","J0071","J0075")を参照
                    '被保険者数等調("J0091","J0095","J0111","J0115")を参照
                    '被保険者数等調("J0161","J0165","J0171","J0175")を参照
                    Dim J2021 As Decimal = Refer2("JISY0923", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Same lookup as J2021 but over five pairs; for example if every added column
                    ' is 40 and every removed column is 4, J2031 = 5 × 36 = 180.
                    Dim J2031 As Decimal = Refer2("JISY0923", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J200101 As String = dr("tb1_J200101")
                    Dim tb1_J200102 As String = dr("tb1_J200102")
                    Dim tb1_J200103 As String = dr("tb1_J200103")
                    Dim tb1_J200104 As String = dr("tb1_J200104")
                    Dim tb1_J200105 As String = dr("tb1_J200105")
                    Dim tb1_J200106 As String = dr("tb1_J200106")
                    Dim tb1_J200107 As String = dr("tb1_J200107")
                    Dim tb1_J200108 As String = dr("tb1_J200108")
                    Dim tb1_J200109 As String = dr("tb1_J200109")
                    '----------------------------------------------------------------
                    '給付実績等調
                    Dim tb1_J204101 As Decimal = dr("tb1_J204101")   '1医療給付費分_費用額(40)
                    ' Each read converts the column value to Decimal, so a NULL in any of these
                    ' columns throws, which aborts the run through the Catch below; rows already
                    ' updated earlier in the loop keep their new values as far as this method is
                    ' concerned.
                    Dim tb1_J204102 As Decimal = dr("tb1_J204102")   '1医療給付費分_費用額(41)
                    Dim tb1_J204103 As Decimal = dr("tb1_J204103")   '1医療給付費分_費用額(50)
                    Dim tb1_J204104 As Decimal = dr("tb1_J204104")   '1医療給付費分_費用額(60)
                    Dim tb1_J204105 As Decimal = dr("tb1_J204105")   '1医療給付費分_費用額(70)
                    Dim tb1_J204106 As Decimal = dr("tb1_J204106")   '1医療給付費分_費用額(80)
                    Dim tb1_J204107 As Decimal = dr("tb1_J204107")   '1医療給付費分_費用額(90)
                    Dim tb1_J204108 As Decimal = dr("tb1_J204108")   '1医療給付費分_費用額(91)
                    Dim tb1_J204109 As Decimal = dr("tb1_J204109")   '1医療給付費分_費用額(A0)
                    Dim tb1_J204401 As Decimal = dr("tb1_J204401")   '1入院時食事療養_費用額(40)-(80)
                    Dim tb1_J204402 As Decimal = dr("tb1_J204402")   '1入院時食事療養_費用額(91)
                    Dim tb1_J204403 As Decimal = dr("tb1_J204403")   '1入院時食事療養_費用額(A0)
                    Dim tb1_J204404 As Decimal = dr("tb1_J204404")   '1入院時食事療養_件数(40)-(80)
                    Dim tb1_J204405 As Decimal = dr("tb1_J204405")   '1入院時食事療養_件数(91)
                    Dim tb1_J204406 As Decimal = dr("tb1_J204406")   '1入院時食事療養_件数(A0)
                    Dim tb1_J204407 As Decimal = dr("tb1_J204407")   '1入院時食事療養_日数(40)-(80)
                    Dim tb1_J204408 As Decimal = dr("tb1_J204408")   '1入院時食事療養_日数(91)
                    Dim tb1_J204409 As Decimal = dr("tb1_J204409")   '1入院時食事療養_日数(A0)
                    Dim tb1_J204501 As Decimal = dr("tb1_J204501")   '入院時食事療養_食事療養標準負担額_件数(40)
                    Dim tb1_J204502 As Decimal = dr("tb1_J204502")   '入院時食事療養_食事療養標準負担額_件数(50)
                    Dim tb1_J204503 As Decimal = dr("tb1_J204503")   '入院時食事療養_食事療養標準負担額_件数(60)
                    Dim tb1_J204504 As Decimal = dr("tb1_J204504")   '入院時食事療養_食事療養標準負担額_件数(70)
                    Dim tb1_J204505 As Decimal = dr("tb1_J204505")   '入院時食事療養_食事療養標準負担額_件数(80)
                    Dim tb1_J204506 As Decimal = dr("tb1_J204506")   '入院時食事療養_食事療養標準負担額_件数(90)
                    Dim tb1_J204507 As Decimal = dr("tb1_J204507")   '入院時食事療養_食事療養標準負担額_件数(91)
                    Dim tb1_J204508 As Decimal = dr("tb1_J204508")   '入院時食事療養_食事療養標準負担額_件数(A0)
                    Dim tb1_J204509 As Decimal = dr("tb1_J204509")   '入院時食事療養_食事療養標準負担額_件数(A1)
                    '----------------------------------------------------------------
                    'JISY07001　Update
                    Dim tb1_J2201 As Decimal = tb1_J204101 + tb1_J204102 + tb1_J204103 + tb1_J204104 + tb1_J204105 + tb1_J204106 + tb1_J204107 + tb1_J204108 + tb1_J204109    '1医療給付費分_費用額(40)+(41)+(50)+(60)+(70)+(80)+(90)+(91)+(A0)
                    ' J2201 adds the nine medical cost columns J204101 to J204109, and J2205 adds
                    ' the nine meal standard burden count columns J204501 to J204509.
                    Dim tb1_J2205 As Decimal = tb1_J204501 + tb1_J204502 + tb1_J204503 + tb1_J204504 + tb1_J204505 + tb1_J204506 + tb1_J204507 + tb1_J204508 + tb1_J204509    '1入院時食事療養_食事療養標準負担額_件数(40)+(50)+(60)+(70)+(80)+(90)+(91)+(A0)+(A1)
                    ' For example, J2021=153, J2031=180 and J2201=1000 give J2211 = 1333.
                    Dim tb1_J2211 As Decimal = J2021 + J2031 + tb1_J2201               '請求数量
                    ' Uses the same two counts as J2211 but adds J2205 in place of J2201; with
                    ' J2205=25 the result is 153+180+25 = 358.
                    Dim tb1_J2215 As Decimal = J2021 + J2031 + tb1_J2205               '請求数量
                    ' Sql is reused for the UPDATE; the select text has already been sent, so
                    ' overwriting it does not affect the open reader.
                    Sql = "UPDATE JISY07001 SET "
                    Sql &= " J2021 =  " & J2021
                    Sql &= ",J2031 =  " & J2031
                    Sql &= ",J2201 =  " & tb1_J2201
                    Sql &= ",J2205 =  " & tb1_J2205
                    Sql &= ",J2211 =  " & tb1_J2211
                    Sql &= ",J2215 =  " & tb1_J2215
                    ' PKSEQ comes from the row just read, so each UPDATE touches only that one
                    ' row.
                    Sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One statement is sent for each row, inside the loop, while the reader is
                    ' still positioned on that row.
                    _database.ExecuteSql(Sql)
                End While
            End If
            ' Reached only after every row has been read and updated without an exception.
            RtnBln = True
        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as the
            ' inner exception, so callers see which update step failed.
            Throw New Exception("J06004更51 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure; if ExecuteSql2 itself threw, dr is still Nothing
            ' and nothing is disposed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Returns True here, since any failure has already left the method through the rethrow.
        Return (RtnBln)
    End Function
End Class
