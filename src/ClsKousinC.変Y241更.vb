' Recalculates the derived amounts Y209, Y216 and Y217 on form 様式Y21 and mirrors the figures into
' the matching 様式Y22 row. One SELECT joins 様式Y21, 様式Y22, 様式Y11 and 様式Y12 on year, prefecture,
' insurer and DIV, limited to DIV 4, FiscalYear and PrefectureNumber. For each joined row, Y21 is
' updated first, then Y22, each through _database.ExecuteSql and keyed by PKSEQ, while the reader
' is still open. The reader is disposed in Finally whether the loop ends or throws.
Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 picks the scope: 0 limits rows to InsurerNumber, and 1 takes every insurer whose
    ''' 保険者マスタ row has SEL = 1. Any other value matches no rows, so nothing is updated and the
    ''' method returns True.
    ''' </summary>
    Public Function 変Y241更(gikbn1 As Integer) As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' Set to True only after the loop, and every exception is rethrown, so the method either
        ' returns True or throws.
        Dim flgSeigo As Boolean = False
        Dim strSQL As String
        Dim strUpd As String

        ' tb3 and tb4 supply only PKSEQ. Their inner joins drop any Y21/Y22 pair that lacks a
        ' 様式Y11 or 様式Y12 row with the same keys.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"    'PKSEQ      ---(1)
        strSQL &= ",tb2.PKSEQ as tb2_PKSEQ"    'PKSEQ      ---(1)
        strSQL &= ",tb3.PKSEQ as tb3_PKSEQ"    'PKSEQ      ---(1)
        strSQL &= ",tb4.PKSEQ as tb4_PKSEQ"    'PKSEQ      ---(1)
        strSQL &= ",tb1.年度 as tb1_年度"      '年度       ---(2)
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"      '都道府県番号       ---(3)
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"      '保険者番号       ---(4)
        strSQL &= ",tb1.Y207 as tb1_Y207"      'Y207       ---(5)
        strSQL &= ",tb1.Y208 as tb1_Y208"      'Y208       ---(6)
        strSQL &= ",tb1.Y209 as tb1_Y209"      'Y209       ---(7)
        strSQL &= ",tb1.Y210 as tb1_Y210"      'Y210       ---(8)
        strSQL &= ",tb1.Y211 as tb1_Y211"      'Y211       ---(9)
        strSQL &= ",tb1.Y216 as tb1_Y216"      'Y216       ---(10)
        strSQL &= ",tb1.Y217 as tb1_Y217"      'Y217       ---(11)
        strSQL &= ",tb2.年度 as tb2_年度"      '年度       ---(12)
        strSQL &= ",tb2.都道府県番号 as tb2_都道府県番号"      '都道府県番号       ---(13)
        strSQL &= ",tb2.保険者番号 as tb2_保険者番号"      '保険者番号       ---(14)
        strSQL &= ",tb2.Y2107 as tb2_Y2107"    'Y2107      ---(15)
        strSQL &= ",tb2.Y2108 as tb2_Y2108"    'Y2108      ---(16)
        strSQL &= ",tb2.Y2109 as tb2_Y2109"    'Y2109      ---(17)
        strSQL &= ",tb2.Y2110 as tb2_Y2110"    'Y2110      ---(18)
        strSQL &= ",tb2.Y2111 as tb2_Y2111"    'Y2111      ---(19)
        strSQL &= ",tb2.Y2116 as tb2_Y2116"    'Y2116      ---(20)
        strSQL &= ",tb2.Y2117 as tb2_Y2117"    'Y2117      ---(21)
        strSQL &= ",tb2.省令8条 as tb2_省令8条"    '省令8条      ---(22)
        strSQL &= ",tb1.Y300 as tb1_Y300"    'Y300      ---(1001)
        strSQL &= ",tb1.Y400 as tb1_Y400"    'Y400      ---(1002)
        strSQL &= ",tb1.Y500 as tb1_Y500"    'Y500      ---(1003)
        strSQL &= ",tb1.Y600 as tb1_Y600"    'Y600      ---(1004)
        strSQL &= ",tb1.Y700 as tb1_Y700"    'Y700      ---(1005)
        strSQL &= ",tb1.Y800 as tb1_Y800"    'Y800      ---(1006)
        strSQL &= ",tb1.Y900 as tb1_Y900"    'Y900      ---(1007)
        strSQL &= ",tb2.Y1000 as tb2_Y1000"    'Y1000      ---(23)
        strSQL &= ",tb2.Y1100 as tb2_Y1100"    'Y1100      ---(24)
        strSQL &= ",tb2.Y1200 as tb2_Y1200"    'Y1200      ---(25)
        strSQL &= ",tb2.Y1300 as tb2_Y1300"    'Y1300      ---(26)
        strSQL &= ",tb2.Y1400 as tb2_Y1400"    'Y1400      ---(27)
        strSQL &= ",tb2.Y1500 as tb2_Y1500"    'Y1500      ---(28)
        strSQL &= " from 様式Y21 as tb1"
        strSQL &= " inner join 様式Y22 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        strSQL &= " inner join 様式Y11 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        strSQL &= " inner join 様式Y12 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' FiscalYear is compared as quoted text, while PrefectureNumber and InsurerNumber are
        ' inlined as numbers. gikbn1 is written in as a literal, so the database chooses the
        ' branch. When no master row exists, the subquery yields NULL, which fails the = 1 test
        ' and skips that insurer.
        strSQL &= "  where tb1.年度 =  '" & FiscalYear & "' " _
                & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() _
            & " and  tb1.年度 = tb2.年度 " _
            & " and  tb1.都道府県番号 = tb2.都道府県番号 " _
            & " and  tb1.保険者番号 = tb2.保険者番号 " _
            & " and  tb1.年度 = tb3.年度 " _
            & " and  tb1.都道府県番号 = tb3.都道府県番号 " _
            & " and  tb1.保険者番号 = tb3.保険者番号 " _
            & " and  tb1.年度 = tb4.年度 " _
            & " and  tb1.都道府県番号 = tb4.都道府県番号 " _
            & " and  tb1.保険者番号 = tb4.保険者番号  " _
            & " and  (( " & gikbn1.ToString() & " = 0   and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " _
                & " or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ" _
            & " where  TCD = tb1.都道府県番号 " _
            & " and  HCD = tb1.保険者番号)  = 1))" _
            & " and  tb1.DIV = 4 " _
            & " and  tb1.DIV = tb2.DIV " _
            & " and  tb1.DIV = tb3.DIV " _
            & " and  tb1.DIV = tb4.DIV"


        Try
            ' Only HasRows and Read are used, so an empty result skips the loop and still returns
            ' True.
            reader = _database.ExecuteSql2(strSQL)
            If reader.HasRows Then
                While reader.Read

                    ' The year is held as a Date and later converted to text by VB string
                    ' conversion when it is placed in the 省令8条 lookup filter.
                    Dim tb1_年度 As Date = reader.Item("tb1_年度") '年度       ---(2)
                    ' A NULL in any of these numeric columns cannot convert to Decimal, so the
                    ' resulting exception ends the whole run through the Catch block.
                    Dim tb1_都道府県番号 As Decimal = reader.Item("tb1_都道府県番号") '都道府県番号       ---(3)
                    Dim tb1_保険者番号 As Decimal = reader.Item("tb1_保険者番号") '保険者番号       ---(4)
                    Dim tb1_Y207 As Decimal = reader.Item("tb1_Y207") 'Y207       ---(5)
                    Dim tb1_Y208 As Decimal = reader.Item("tb1_Y208") 'Y208       ---(6)
                    Dim tb1_Y210 As Decimal = reader.Item("tb1_Y210") 'Y210       ---(8)
                    Dim tb1_Y211 As Decimal = reader.Item("tb1_Y211") 'Y211       ---(9)

                    'Y207－Y208－Y210－Y211
                    Dim NewY209 As Decimal = tb1_Y207 - tb1_Y208 - tb1_Y210 - tb1_Y211
                    'Y207-Y210
                    Dim NewY216 As Decimal = tb1_Y207 - tb1_Y210
                    'Y208 
                    Dim NewY217 As Decimal = tb1_Y208


                    'Y300      ---(1001)
                    Dim tb1_Y300 As String = If(IsDBNull(reader.Item("tb1_Y300")), "", reader.Item("tb1_Y300")) 'Y300      ---(1001)
                    'Y400      ---(1002)
                    Dim tb1_Y400 As String = If(IsDBNull(reader.Item("tb1_Y400")), "", reader.Item("tb1_Y400")) 'Y400      ---(1002)
                    'Y500      ---(1003)
                    Dim tb1_Y500 As String = If(IsDBNull(reader.Item("tb1_Y500")), "", reader.Item("tb1_Y500")) 'Y500      ---(1003)
                    'Y600      ---(1004)
                    Dim tb1_Y600 As String = If(IsDBNull(reader.Item("tb1_Y600")), "", reader.Item("tb1_Y600")) 'Y600      ---(1004)
                    'Y700      ---(1005)
                    Dim tb1_Y700 As String = If(IsDBNull(reader.Item("tb1_Y700")), "", reader.Item("tb1_Y700")) 'Y700      ---(1005)
                    'Y800      ---(1006)
                    Dim tb1_Y800 As String = If(IsDBNull(reader.Item("tb1_Y800")), "", reader.Item("tb1_Y800")) 'Y800      ---(1006)
                    'Y900      ---(1007)
                    Dim tb1_Y900 As String = If(IsDBNull(reader.Item("tb1_Y900")), "", reader.Item("tb1_Y900")) 'Y900      ---(1007)


                    'Y1000      ---(23)
                    Dim tb2_Y1000 As String = If(IsDBNull(reader.Item("tb2_Y1000")), "", reader.Item("tb2_Y1000")) 'Y1000      ---(23)
                    'Y1100      ---(24)
                    Dim tb2_Y1100 As String = If(IsDBNull(reader.Item("tb2_Y1100")), "", reader.Item("tb2_Y1100")) 'Y1100      ---(24)
                    'Y1200      ---(25)
                    Dim tb2_Y1200 As String = If(IsDBNull(reader.Item("tb2_Y1200")), "", reader.Item("tb2_Y1200")) 'Y1200      ---(25)
                    'Y1300      ---(26)
                    Dim tb2_Y1300 As String = If(IsDBNull(reader.Item("tb2_Y1300")), "", reader.Item("tb2_Y1300")) 'Y1300      ---(26)
                    'Y1400      ---(27)
                    Dim tb2_Y1400 As String = If(IsDBNull(reader.Item("tb2_Y1400")), "", reader.Item("tb2_Y1400")) 'Y1400      ---(27)
                    'Y1500      ---(28)
                    Dim tb2_Y1500 As String = If(IsDBNull(reader.Item("tb2_Y1500")), "", reader.Item("tb2_Y1500")) 'Y1500      ---(28)

                    ' The amounts computed above follow these rules: with Y207 = 1000, Y208 = 200,
                    ' Y210 = 150 and Y211 = 50, Y209 = 1000 − 200 − 150 − 50 = 600, Y216 = 1000 −
                    ' 150 = 850, and Y217 = 200. The text columns were mapped from NULL to "" so
                    ' that Replace can double single quotes before they go into SQL literals.
                    strUpd = "UPDATE 様式Y21 SET "
                    ' Decimals are joined into the SQL with VB's default number-to-text conversion
                    ' and no quotes.
                    strUpd &= " Y209 =  " & NewY209
                    strUpd &= ",Y216 =  " & NewY216
                    strUpd &= ",Y217 =  " & NewY217
                    'Y300      ---(1001)
                    strUpd &= ",Y300 = '" & tb1_Y300.Replace("'", "''") & "'"
                    'Y400      ---(1002)
                    strUpd &= ",Y400 = '" & tb1_Y400.Replace("'", "''") & "'"
                    'Y500      ---(1003)
                    strUpd &= ",Y500 = '" & tb1_Y500.Replace("'", "''") & "'"
                    'Y600      ---(1004)
                    strUpd &= ",Y600 = '" & tb1_Y600.Replace("'", "''") & "'"
                    'Y700      ---(1005)
                    strUpd &= ",Y700 = '" & tb1_Y700.Replace("'", "''") & "'"
                    'Y800      ---(1006)
                    strUpd &= ",Y800 = '" & tb1_Y800.Replace("'", "''") & "'"
                    'Y900      ---(1007)
                    strUpd &= ",Y900 = '" & tb1_Y900.Replace("'", "''") & "'"

                    ' Y300 to Y900 are written back with the values just read from this row. Their
                    ' only net effect is that NULL becomes an empty string. If the join yields
                    ' several rows for one tb1 PKSEQ, this update repeats for each of them.
                    strUpd += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"

                    ' The method groups the two updates in no transaction of its own. If the Y22
                    ' update below fails, this Y21 update for the row has already been sent.
                    _database.ExecuteSql(strUpd)

                    '届出書 
                    strUpd = "UPDATE 様式Y22 SET "
                    ' Y22 gets Y21's source amounts Y207, Y208, Y210 and Y211 together with the
                    ' three recalculated values, so both forms carry the same figures.
                    strUpd &= " Y2107 =  " & tb1_Y207
                    strUpd &= ",Y2108 =  " & tb1_Y208
                    strUpd &= ",Y2109 =  " & NewY209
                    strUpd &= ",Y2110 =  " & tb1_Y210
                    strUpd &= ",Y2111 =  " & tb1_Y211
                    strUpd &= ",Y2116 =  " & NewY216
                    strUpd &= ",Y2117 =  " & NewY217

                    ' The text comes from Refer on 算定省令/変更, filtered by this row's year,
                    ' prefecture and insurer. Quotes are doubled before it is embedded.
                    strUpd &= ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"

                    'Y1000      ---(23)
                    strUpd &= ",Y1000 = '" & tb2_Y1000.Replace("'", "''") & "'"
                    'Y1100      ---(24)
                    strUpd &= ",Y1100 = '" & tb2_Y1100.Replace("'", "''") & "'"
                    'Y1200      ---(25)
                    strUpd &= ",Y1200 = '" & tb2_Y1200.Replace("'", "''") & "'"
                    'Y1300      ---(26)
                    strUpd &= ",Y1300 = '" & tb2_Y1300.Replace("'", "''") & "'"
                    'Y1400      ---(27)
                    strUpd &= ",Y1400 = '" & tb2_Y1400.Replace("'", "''") & "'"
                    'Y1500      ---(28)
                    strUpd &= ",Y1500 = '" & tb2_Y1500.Replace("'", "''") & "'"

                    ' As in Y21, Y1000 to Y1500 are rewritten from their own values, so a NULL
                    ' there becomes an empty string. tb2_PKSEQ targets the exact Y22 row found by
                    ' the join.
                    strUpd += " where PKSEQ = " & reader.Item("tb2_PKSEQ") & ";"

                    ' This runs after the Y21 update for the same row, so Y22 never gets figures
                    ' that Y21 has not been sent first.
                    _database.ExecuteSql(strUpd)
                End While
            End If

            ' Reached only after every joined row has had both updates, or when there were no
            ' rows.
            flgSeigo = True
        Catch ex As Exception
            ' The method name goes before the message and the original exception is kept as
            ' InnerException. Updates already run for earlier rows are not undone here.
            Throw New Exception("変Y241更 " & ex.Message, ex)
        Finally
            ' reader stays Nothing if ExecuteSql2 throws, so the check avoids a null dereference
            ' in that case.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        ' Given the Catch above, this line is reached only with flgSeigo True.
        Return flgSeigo
    End Function

End Class
