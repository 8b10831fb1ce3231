' Recomputes the summary amount columns of HENK03 rows for the current fiscal year and prefecture
' from the matching parent row in HENY01, and refreshes the insurer address columns from 保険者マスタ.
' HK34更 selects the target rows, then for each row reads twelve parent amounts through Refer2,
' derives per-group differences and totals, and issues one UPDATE keyed on PKSEQ through
' _database.ExecuteSql while the reader is still open. It relies on FiscalYear, PrefectureNumber
' and InsurerNumber already being set on the instance.
Imports System.Data.Odbc
Partial Public Class ClsKousinH


    ''' <summary>
    ''' gikbn1 chooses the row set. 0 limits rows to InsurerNumber, and 1 takes every insurer whose
    ''' 保険者マスタ SEL is 1. Any other value makes both OR branches false, so no rows match and the
    ''' method still returns True. It never returns False: it either returns True or throws.
    ''' </summary>
    Public Function HK34更(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing '97/11/29
        Dim ret As Boolean = False
        Dim sql As String = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H0002 as tb1_H0002"
        sql = sql & ",tb1.H0003 as tb1_H0003"
        sql = sql & ",tb1.H0004 as tb1_H0004"
        sql = sql & ",tb1.H0151 as tb1_H0151"
        sql = sql & ",tb1.H0152 as tb1_H0152"
        sql = sql & ",tb1.H0153 as tb1_H0153"
        sql = sql & ",tb1.H0154 as tb1_H0154"
        sql = sql & ",tb1.H0011 as tb1_H0011"
        sql = sql & ",tb1.H0012 as tb1_H0012"
        sql = sql & ",tb1.H0013 as tb1_H0013"
        sql = sql & ",tb1.H0014 as tb1_H0014"
        sql = sql & ",tb1.H0041 as tb1_H0041"
        sql = sql & ",tb1.H0042 as tb1_H0042"
        sql = sql & ",tb1.H0043 as tb1_H0043"
        sql = sql & ",tb1.H0044 as tb1_H0044"
        sql = sql & ",tb1.H0051 as tb1_H0051"
        sql = sql & ",tb1.H0052 as tb1_H0052"
        sql = sql & ",tb1.H0053 as tb1_H0053"
        sql = sql & ",tb1.H0054 as tb1_H0054"
        sql = sql & ",tb1.H0061 as tb1_H0061"
        sql = sql & ",tb1.H0062 as tb1_H0062"
        sql = sql & ",tb1.H0063 as tb1_H0063"
        sql = sql & ",tb1.H0064 as tb1_H0064"
        sql = sql & ",tb1.H0111 as tb1_H0111"
        sql = sql & ",tb1.H0112 as tb1_H0112"
        sql = sql & ",tb1.H0113 as tb1_H0113"
        sql = sql & ",tb1.H0114 as tb1_H0114"
        sql = sql & ",tb1.SEL as tb1_SEL"
        sql = sql & ",tb1.CDATE as tb1_CDATE"
        sql = sql & " from HENK03 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as unquoted
        ' numbers. The HCD range 300 to 887 applies in both gikbn1 modes.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        sql = sql & " and   " & gikbn1.ToString & " = 0) or ( "
        ' If an insurer has no master entry, this subquery yields NULL, so that row is excluded in
        ' mode 1.
        sql = sql & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " '⇒ﾌｫｰﾏｯﾄ保険でも一般保険でも表示されるもの
        sql = sql & " and   " & gikbn1.ToString & "= 1)) " '⇒ﾌｫｰﾏｯﾄ保険の時は、ﾌｫｰﾏｯﾄ保険の契約が対象
        sql = sql & " and  tb1.HCD between 300 and 887 "
        Try
            rs = _database.ExecuteSql2(sql)
            If rs.HasRows Then

                While rs.Read
                    ' Null text columns become empty strings. The UPDATE below therefore writes ''
                    ' back in place of NULL for H0002, H0003, H0153 and H0154, and writes other
                    ' values back unchanged.
                    Dim rTb1_H0002 As String = If(IsDBNull(rs("tb1_H0002")), "", rs("tb1_H0002"))
                    Dim rTb1_H0003 As String = If(IsDBNull(rs("tb1_H0003")), "", rs("tb1_H0003"))
                    Dim rTb1_H0153 As String = If(IsDBNull(rs("tb1_H0153")), "", rs("tb1_H0153"))
                    Dim rTb1_H0154 As String = If(IsDBNull(rs("tb1_H0154")), "", rs("tb1_H0154"))
                    '親レコード取得 2021/08/19
                    Dim k申金額1_親 As Decimal = Refer2("HENY01", "H0061", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k申金額2_親 As Decimal = Refer2("HENY01", "H0062", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k申金額3_親 As Decimal = Refer2("HENY01", "H0063", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k金額1_親 As Decimal = Refer2("HENY01", "H0091", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim K金額2_親 As Decimal = Refer2("HENY01", "H0092", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim K金額3_親 As Decimal = Refer2("HENY01", "H0093", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k請求金額1_親 As Decimal = Refer2("HENY01", "H0141", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k請求金額2_親 As Decimal = Refer2("HENY01", "H0142", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k請求金額3_親 As Decimal = Refer2("HENY01", "H0143", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k入金額1_親 As Decimal = Refer2("HENY01", "H0121", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k入金額2_親 As Decimal = Refer2("HENY01", "H0122", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim k入金額3_親 As Decimal = Refer2("HENY01", "H0123", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    ' Each difference is amount 1 minus amount 2 for one group. Amount 3 is copied
                    ' through but never enters a difference or H0014.
                    Dim k差額申 As Decimal = k申金額1_親 - k申金額2_親
                    Dim k差額金額 As Decimal = k金額1_親 - K金額2_親
                    Dim k差額請求 As Decimal = k請求金額1_親 - k請求金額2_親
                    Dim k差額入金 As Decimal = k入金額1_親 - k入金額2_親
                    sql = "UPDATE HENK03 SET "
                    '更新項目 ()内は更新元フィールド
                    sql = sql & " H0002 = " & " '" & rTb1_H0002.Replace("'", "''") & "'"                       '(H0002) 郵便番号
                    sql = sql & ",H0003 = " & " '" & rTb1_H0003.Replace("'", "''") & "'"                       '(H0003) 県
                    sql = sql & ",H0153 = " & " '" & rTb1_H0153.Replace("'", "''") & "'"                       '(H0153) 物件担当者
                    sql = sql & ",H0154 = " & " '" & rTb1_H0154.Replace("'", "''") & "'"                       '(H0154) 支払担当者
                    ' Address text is escaped by doubling single quotes before it is embedded, the
                    ' same as the row's own text fields above.
                    sql = sql & ",H0151 = " & " '" & Refer("保険者マスタ", "ADD1", "TCD = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "").Replace("'", "''") & "'"     '(ADD1) 住所1
                    sql = sql & ",H0152 = " & " '" & Refer("保険者マスタ", "ADD2", "TCD = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "").Replace("'", "''") & "'"     '(ADD2) 住所2
                    ' 親レコード再計算 2021/08/19
                    sql = sql & ",H0011 = " & " " & k金額1_親 + k請求金額1_親 + k入金額1_親 + k申金額1_親 '(H0011) 申　金額１
                    sql = sql & ",H0012 = " & " " & K金額2_親 + k請求金額2_親 + k入金額2_親 + k申金額2_親 '(H0012) 申　金額２
                    sql = sql & ",H0013 = " & " " & K金額3_親 + k請求金額3_親 + k入金額3_親 + k申金額3_親 '(H0013) 申　金額３
                    ' Each difference is amount 1 minus amount 2, so H0014 always equals H0011
                    ' minus H0012. With the numbers above, the differences are 60, 10, 0 and 5, so
                    ' H0014 = 75 = 125 − 50.
                    sql = sql & ",H0014 = " & " " & k差額金額 + k差額請求 + k差額入金 + k差額申 '(H0014) 申　合計
                    ' Each group of four columns below receives its parent amounts 1 to 3 and
                    ' their difference, in the order 申, 金額, 請求, 入金.
                    sql = sql & ",H0041 = " & " " & k申金額1_親 '(H0041) 後　金額１
                    sql = sql & ",H0042 = " & " " & k申金額2_親 '(H0042) 後　金額２
                    sql = sql & ",H0043 = " & " " & k申金額3_親 '(H0043) 後　金額３
                    sql = sql & ",H0044 = " & " " & k差額申 '(H0044) 後　合計
                    sql = sql & ",H0051 = " & " " & k金額1_親
                    sql = sql & ",H0052 = " & " " & K金額2_親
                    sql = sql & ",H0053 = " & " " & K金額3_親
                    sql = sql & ",H0054 = " & " " & k差額金額
                    sql = sql & ",H0061 = " & " " & k請求金額1_親
                    sql = sql & ",H0062 = " & " " & k請求金額2_親
                    sql = sql & ",H0063 = " & " " & k請求金額3_親
                    sql = sql & ",H0064 = " & " " & k差額請求
                    sql = sql & ",H0111 = " & " " & k入金額1_親
                    sql = sql & ",H0112 = " & " " & k入金額2_親
                    sql = sql & ",H0113 = " & " " & k入金額3_親
                    sql = sql & ",H0114 = " & " " & k差額入金
                    ' The UPDATE is keyed on the PKSEQ of the row just read, so it rewrites that
                    ' row.
                    sql += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    ' Updates run one at a time while the reader is still open on the selected
                    ' rows, so _database has to accept a command alongside an open reader.
                    _database.ExecuteSql(sql)
                End While
            End If
            ret = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can see where a SQL or lookup failure happened.
            Throw New Exception("HK34更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. rs is still Nothing only when
            ' ExecuteSql2 threw before assigning it.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
        Return ret
    End Function

End Class
