' Recalculates the derived columns of HENY09F31 rows for the current FiscalYear and
' PrefectureNumber, and writes the results back to the same table. Each row that matches is read
' once. Rates are looked up through Refer2 and Refer, the amounts are computed, and one UPDATE
' keyed by PKSEQ is sent per row while the reader is still open. When the input flag is nonzero,
' the stored H0018 and H0019 are kept. The function returns True only after every row is
' processed, and any failure is rethrown with the method name as a prefix.
Imports System.Math
Imports Microsoft.Reporting.WebForms

Partial Public Class ClsKousinH

    Function H083F更1(ByVal gikbn1 As Integer) As Boolean
        Dim rN2 As Odbc.OdbcDataReader = Nothing

        H083F更1 = False

        Dim sql As String
        Dim sqlUpd As String
        Dim pNENDO As Date
        Dim pH0001 As String
        Dim pDIV As Decimal
        Dim rat As Decimal
        Dim rat2 As Decimal
        Dim sKEIZOKU As Decimal
        Dim kaigo As Decimal
        Dim SOUKAGAKU As Decimal
        Dim kaisei As Decimal
        Dim SEII As Decimal
        Dim tyoseiritu As Decimal
        Dim siji As Decimal
        Dim H0019_2 As Decimal
        Dim H0019_3 As Decimal
        Dim H0019_4 As Decimal
        Dim nyuuryoku As Decimal

        Try
            sql = "select "
            sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
            sql = sql & ",tb1.NENDO as tb1_NENDO"
            sql = sql & ",tb1.TUKI as tb1_TUKI"
            sql = sql & ",tb1.TCD as tb1_TCD"
            sql = sql & ",tb1.HCD as tb1_HCD"
            sql = sql & ",tb1.DIV as tb1_DIV"
            sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
            sql = sql & ",tb1.H0001 as tb1_H0001"
            sql = sql & ",tb1.H0002 as tb1_H0002"
            sql = sql & ",tb1.H0003 as tb1_H0003"
            sql = sql & ",tb1.H0004 as tb1_H0004"
            sql = sql & ",tb1.H0010 as tb1_H0010"
            sql = sql & ",tb1.H0011 as tb1_H0011"
            sql = sql & ",tb1.H0012 as tb1_H0012"
            sql = sql & ",tb1.H0013 as tb1_H0013"
            sql = sql & ",tb1.H0014 as tb1_H0014"
            sql = sql & ",tb1.H0015 as tb1_H0015"
            sql = sql & ",tb1.H0016 as tb1_H0016"
            sql = sql & ",tb1.H0017 as tb1_H0017"
            sql = sql & ",tb1.H0018 as tb1_H0018"
            sql = sql & ",tb1.H0019 as tb1_H0019"
            sql = sql & ",tb1.入力フラグ as tb1_入力フラグ"

            sql = sql & " from HENY09F31 as tb1"

            ' When gikbn1 is 0, only InsurerNumber's row is selected. When it is 1, every insurer
            ' whose 保険者マスタ SEL is 1 is selected. Either way, HCD must fall between 001 and 887.
            sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                              & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                              & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " + gikbn1.ToString() + " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " + gikbn1.ToString() + "= 1)) " _
                              & " and  tb1.HCD between 001 and 887 "

            rN2 = _database.ExecuteSql2(sql)
            If rN2.HasRows Then
                While rN2.Read

                    pNENDO = rN2("tb1_NENDO")
                    pDIV = rN2("tb1_DIV")
                    If IsDBNull(rN2("tb1_H0001")) = True Then
                        pH0001 = ""
                    Else
                        pH0001 = rN2("tb1_H0001")
                    End If
                    ' An empty H0001 forces nyuuryoku to 0, so that row is recomputed whatever
                    ' flag it stored.
                    If pH0001 = "" Then
                        nyuuryoku = 0
                    Else
                        nyuuryoku = rN2("tb1_入力フラグ")
                    End If
                    sKEIZOKU = rN2("tb1_H0011")
                    kaigo = rN2("tb1_H0012")
                    SOUKAGAKU = rN2("tb1_H0014")
                    kaisei = rN2("tb1_H0015")
                    SEII = rN2("tb1_H0016")
                    ' For HCD 001–299 the 基礎率 rate uses 区分コード 01, for 300–887 it uses 05, and for
                    ' any other value it is 0. The result is rounded to 4 decimals.
                    tyoseiritu = _commonHelper.Round(If((rN2("tb1_HCD") >= "001") And (rN2("tb1_HCD") <= "299"), Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""), If((rN2("tb1_HCD") >= "300") And (rN2("tb1_HCD") <= "887"), Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 0)), 4, enmRoundType.ROUND_OFF)
                    rat = _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & CStr(pNENDO) & "' And 区分 = 1 And CD = '" & SqlText(pH0001) & "'", ""), 4, enmRoundType.ROUND_OFF)
                    ' Recomputed as floor((H0011 − H0014) × rat). For example, H0011=1000,
                    ' H0014=200 and rat=0.5 give 400.
                    rat2 = If(nyuuryoku = 0, _commonHelper.Round((sKEIZOKU - SOUKAGAKU) * rat, 0, enmRoundType.ROUND_DOWN), rN2("tb1_H0018"))
                    ' With rat2=400 and tyoseiritu=0.1234, this gives floor(280) + floor(49.36) =
                    ' 329.
                    siji = If(nyuuryoku = 0, _commonHelper.Round(rat2 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(rat2 * tyoseiritu, 0, enmRoundType.ROUND_DOWN), rN2("tb1_H0019"))

                    ' The ratio (floor(diff×7/10) + H0016) / diff is truncated to 4 decimals and
                    ' multiplied by rat2, where diff is H0011 − H0014. A zero diff yields 0
                    ' instead of dividing. For example, diff=800, H0016=100 and rat2=400 give
                    ' 660/800 = 0.825, then 330.
                    H0019_3 = If(nyuuryoku = 0, _commonHelper.Round(If(sKEIZOKU - SOUKAGAKU <> 0, _commonHelper.Round((_commonHelper.Round((sKEIZOKU - SOUKAGAKU) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + SEII) / (sKEIZOKU - SOUKAGAKU), 4, enmRoundType.ROUND_DOWN) * rat2, 0), 0, enmRoundType.ROUND_DOWN), rN2("tb1_H0019"))
                    H0019_4 = If(nyuuryoku = 0, _commonHelper.Round(kaigo * rat, 0, enmRoundType.ROUND_DOWN), rN2("tb1_H0019"))
                    ' DIV 19–36 takes H0019_4, DIV 10–18 takes H0019_3, and any other DIV takes
                    ' siji. For flagged rows all three equal the stored H0019, so it is left
                    ' unchanged.
                    H0019_2 = If(rN2("tb1_DIV") >= "19" And rN2("tb1_DIV") <= "36", H0019_4, If(rN2("tb1_DIV") >= "10" And rN2("tb1_DIV") <= "18", H0019_3, siji))

                    sqlUpd = "UPDATE HENY09F31 SET "
                    sqlUpd = sqlUpd & " H0001 =  '" & SqlText(pH0001) & "'"
                    If pH0001 = "" Then
                        sqlUpd = sqlUpd & ",H0002 =  ''"
                        sqlUpd = sqlUpd & ",H0003 =  ''"
                        sqlUpd = sqlUpd & ",H0004 =  ''"
                    Else
                        ' H0002–H0004 are consecutive two-character slices of H0001, so this
                        ' branch needs H0001 to have at least six characters.
                        sqlUpd = sqlUpd & ",H0002 =  '" & SqlText(pH0001.Substring(0, 2)) & "'"
                        sqlUpd = sqlUpd & ",H0003 =  '" & SqlText(pH0001.Substring(2, 2)) & "'"
                        sqlUpd = sqlUpd & ",H0004 =  '" & SqlText(pH0001.Substring(4, 2)) & "'"
                    End If
                    ' H0010 is read from the same 附表事業名 entry that supplied rat.
                    sqlUpd = sqlUpd & ",H0010 =  '" & SqlText(Refer("附表事業名", "中名称", "NENDO = '" & CStr(pNENDO) & "' And 区分 = 1 And CD = '" & SqlText(pH0001) & "'", "")) & "'"
                    ' H0013 is recomputed for every row, flagged or not.
                    sqlUpd = sqlUpd & ",H0013 =  " & (sKEIZOKU - kaigo - SOUKAGAKU - kaisei)
                    sqlUpd = sqlUpd & ",H0017 =  " & _commonHelper.Round(rat, 4, enmRoundType.ROUND_OFF)
                    sqlUpd = sqlUpd & ",H0018 =  " & _commonHelper.Round(rat2, 0, enmRoundType.ROUND_DOWN)
                    sqlUpd = sqlUpd & ",H0019 =  " & H0019_2
                    sqlUpd = sqlUpd & ",入力フラグ =  " & nyuuryoku
                    sqlUpd = sqlUpd + " where PKSEQ = " & rN2("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlUpd)
                End While
            End If

            H083F更1 = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("H083F更1 " + ex.Message, ex)

        Finally

            ' The reader is released on both success and failure. It is still Nothing if the query
            ' itself threw.
            If rN2 IsNot Nothing Then
                rN2.Dispose()
            End If

        End Try

    End Function
End Class
