' Recomputes derived amounts for the JISY08KF731 rows whose KBN is 7315 for the current fiscal
' year and prefecture. The gikbn1 argument chooses between the single insurer in InsurerNumber and
' every insurer flagged in the insurer master. For each row read, it combines the row's own
' amounts with values looked up through Refer and Refer2 from JISY08F31 and 基礎率, then runs one
' UPDATE keyed on that row's PKSEQ. The reader stays open while these updates run. Any error is
' rethrown with the method name prefixed, and the reader is disposed in every case.
Option Strict Off
Option Explicit On

Partial Public Class ClsKousinJ

    '------------------------------------------------------------------------------
    ' 機能　　　: テーブルJISY08KF731の各項目を更新する
    ' 返り値　　: 
    ' 機能説明　: 
    '　　　　　　
    ' 備考　　　: 
    '------------------------------------------------------------------------------
    Public Function J070315F更1(ByVal gikbn1 As Integer) As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose it even when
        ' ExecuteSql2 throws before assigning it.
        Dim myReader1 As Odbc.OdbcDataReader = Nothing
        ' The result becomes True only after every row has been updated; failures leave through
        ' the rethrown exception rather than a False return.
        J070315F更1 = False

        ' The loop reads columns by the tb1_ aliases built here, so renaming an alias means
        ' changing the matching Item lookup.
        Dim SQLtext As String = "select "
        SQLtext = SQLtext & " tb1.PKSEQ as tb1_PKSEQ"
        SQLtext = SQLtext & ",tb1.NENDO as tb1_NENDO"
        SQLtext = SQLtext & ",tb1.TUKI as tb1_TUKI"
        SQLtext = SQLtext & ",tb1.TCD as tb1_TCD"
        SQLtext = SQLtext & ",tb1.HCD as tb1_HCD"
        SQLtext = SQLtext & ",tb1.DIV as tb1_DIV"
        SQLtext = SQLtext & ",tb1.KBN as tb1_KBN"
        SQLtext = SQLtext & ",tb1.CHKKEY as tb1_CHKKEY"
        '7315
        SQLtext = SQLtext & ",tb1.J0001 as tb1_J0001"       '＜医療費　計＞【計】                                
        SQLtext = SQLtext & ",tb1.J0002 as tb1_J0002"       '＜医療費　計＞                                      
        SQLtext = SQLtext & ",tb1.J0003 as tb1_J0003"       '＜医療費　計＞全国平均の一人あた                    
        SQLtext = SQLtext & ",tb1.J0004 as tb1_J0004"       '＜医療費　計＞全国平均一人あたり医療費を１．７倍した        
        SQLtext = SQLtext & ",tb1.J0010 as tb1_J0010"       '＜一般医療費＞【計】                                
        SQLtext = SQLtext & ",tb1.J0011 as tb1_J0011"       '＜一般医療費＞医療費額（表章用）                    
        SQLtext = SQLtext & ",tb1.J0012 as tb1_J0012"       '＜一般医療費＞うち１／３負担                       
        SQLtext = SQLtext & ",tb1.J0013 as tb1_J0013"       '＜一般医療費＞　　（再掲）食事標準負（全?）        
        SQLtext = SQLtext & ",tb1.J0014 as tb1_J0014"       '＜一般医療費＞　　（再掲）食事標準負（70歳未満）    
        SQLtext = SQLtext & ",tb1.J0015 as tb1_J0015"       '＜一般医療費＞　　（再掲）高額療養費                
        SQLtext = SQLtext & ",tb1.J0016 as tb1_J0016"       '＜一般医療費＞　　（再掲）入院時食事療養費         
        SQLtext = SQLtext & ",tb1.J0017 as tb1_J0017"       '＜一般医療費＞　　（再掲）受診率（74歳以下）        
        SQLtext = SQLtext & ",tb1.J0018 as tb1_J0018"       '＜一般医療費＞①該当者数＝一般医療費額×⑥率（74歳以下）
        SQLtext = SQLtext & ",tb1.J0019 as tb1_J0019"       '＜一般医療費＞訂正（一般医療費）                    
        ' The condition below embeds gikbn1 as a literal, so only one OR branch can hold. With 0,
        ' only the row whose HCD equals InsurerNumber matches; with 1, every HCD whose 保険者マスタ SEL
        ' is 1 matches. In both cases HCD must also lie between 300 and 887.
        SQLtext = SQLtext & " from JISY08KF731 as tb1"
        'データ存在年度
        SQLtext = SQLtext & " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" &
            " " & " and  tb1.TCD =  " & PrefectureNumber.ToString &
            " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" &
            " " & " and  tb1.HCD between 300 and 887" & "" &
            " " & " and  tb1.KBN = '" & "7315" & "' "

        Try

            'SQL文の実行
            myReader1 = _database.ExecuteSql2(SQLtext)

            ' When no rows match, the loop is skipped and the method still returns True.
            If myReader1.HasRows Then

                While myReader1.Read

                    ' NENDO is converted to Date through late binding, and this value is
                    ' concatenated as text into the 基礎率 lookup.
                    Dim 年度 As Date = myReader1.Item("tb1_NENDO")

                    ' Each value is converted implicitly to Decimal, so a DBNull column throws and
                    ' aborts the whole run through the Catch.
                    Dim J0011 As Decimal = myReader1.Item("tb1_J0011")   '＜一般医療費＞医療費額（表章用）                    
                    Dim J0012 As Decimal = myReader1.Item("tb1_J0012")   '＜一般医療費＞うち１／３負担                       
                    Dim J0014 As Decimal = myReader1.Item("tb1_J0014")   '＜一般医療費＞　　（再掲）食事標準負（70歳未満）    
                    Dim J0015 As Decimal = myReader1.Item("tb1_J0015")   '＜一般医療費＞　　（再掲）高額療養費                
                    Dim J0016 As Decimal = myReader1.Item("tb1_J0016")   '＜一般医療費＞　　（再掲）入院時食事療養費         
                    ' J0017 comes from the JISY08F31 row with the same NENDO, TCD, HCD and DIV,
                    ' not from this table's own J0017. It is written back by the UPDATE.
                    Dim J0017 As Decimal = Refer2("JISY08F31", "J0017", "NENDO = '" & myReader1.Item("tb1_NENDO") & "'" & " And " &
                                                                        "TCD" & " = " & myReader1.Item("tb1_TCD") & " And " &
                                                                        "HCD" & " = " & myReader1.Item("tb1_HCD") & " And " &
                                                                        "DIV" & " = " & myReader1.Item("tb1_DIV"), "")       '＜一般医療費＞　　（再掲）受診率（74歳以下）        

                    ' For example, J0011 = 10000, J0014 = 2000 and J0017 = 0.05 give (10000 -
                    ' 2000) × 0.05 = 400, rounded down.
                    Dim J0018 As Decimal = _common.Round((J0011 - J0014) * J0017, 0, enmRoundType.ROUND_DOWN)  '＜一般医療費＞①該当者数＝一般医療費額×⑥率（74歳以下）
                    ' ⑦率
                    Dim J0007 As Decimal = Refer2("基礎率", "率", "年度 = '" & 年度 & "'" & " And 区分コード = 13", "")
                    ' Both parts are rounded down separately before adding. With J0018 = 400 and
                    ' J0007 = 0.1, this gives 280 + 40 = 320.
                    Dim J0008 As Decimal = _
                        _common.Round(J0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018 * J0007, 0, enmRoundType.ROUND_DOWN)
                    ' The ratio (floor(base × 7/10) + J0016) / base is rounded to 8 decimals,
                    ' multiplied by J0018 and rounded down, where base = J0011 - J0014. A zero
                    ' base yields 0 instead of dividing. For example, base 8000 and J0016 = 500
                    ' give 6100 / 8000 = 0.7625, and 0.7625 × 400 = 305.
                    Dim J0015det As Decimal = _common.Round(
                                            If((J0011 - J0014) = 0, 0, _common.Round((_common.Round((J0011 - J0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + J0016) / (J0011 - J0014), 8, enmRoundType.ROUND_OFF) * J0018), 0, enmRoundType.ROUND_DOWN)
                    ' Rounding down applies here as well. For example, J0012 = 3000 and J0017 =
                    ' 0.05 give 150.
                    Dim J0009 As Decimal = _common.Round(J0012 * J0017, 0, enmRoundType.ROUND_DOWN)  '〔該当者の一般医療費（全体）うち、
                    ' DIV is compared as text. A DIV from "01" to "09" takes J0008, one from "10"
                    ' to "18" takes J0015det, and any other value takes J0009.
                    Dim J0019 As Decimal = If(myReader1.Item("tb1_DIV") >= "01" And myReader1.Item("tb1_DIV") <= "09", J0008,
                                              If(myReader1.Item("tb1_DIV") >= "10" And myReader1.Item("tb1_DIV") <= "18", J0015det,
                                                 J0009))

                    '総医療費
                    SQLtext = "UPDATE JISY08KF731 SET "
                    ' J0001 to J0004 and J0010 are copied unchanged from the matching JISY08F31
                    ' row. Each is written as a quoted string with single quotes doubled, and
                    ' appending "" turns a Nothing result into an empty string.
                    SQLtext = SQLtext & " J0001 =  '" &
                        (Refer("JISY08F31", "J0001", "NENDO = '" & myReader1.Item("tb1_NENDO") & "'" & " And " &
                                                                                    "TCD" & " = " & myReader1.Item("tb1_TCD") & " And " &
                                                                                    "HCD" & " = " & myReader1.Item("tb1_HCD") & " And " &
                                                                                    "DIV" & " = " & myReader1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    SQLtext = SQLtext & ",J0002 =  '" &
                        (Refer("JISY08F31", "J0002", "NENDO = '" & myReader1.Item("tb1_NENDO") & "'" & " And " &
                                                                                    "TCD" & " = " & myReader1.Item("tb1_TCD") & " And " &
                                                                                    "HCD" & " = " & myReader1.Item("tb1_HCD") & " And " &
                                                                                    "DIV" & " = " & myReader1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQLtext = SQLtext & ",J0003 =  '" &
                        (Refer("JISY08F31", "J0003", "NENDO = '" & myReader1.Item("tb1_NENDO") & "'" & " And " &
                                                                                    "TCD" & " = " & myReader1.Item("tb1_TCD") & " And " &
                                                                                    "HCD" & " = " & myReader1.Item("tb1_HCD") & " And " &
                                                                                    "DIV" & " = " & myReader1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQLtext = SQLtext & ",J0004 =  '" &
                        (Refer("JISY08F31", "J0004", "NENDO = '" & myReader1.Item("tb1_NENDO") & "'" & " And " &
                                                                                    "TCD" & " = " & myReader1.Item("tb1_TCD") & " And " &
                                                                                    "HCD" & " = " & myReader1.Item("tb1_HCD") & " And " &
                                                                                    "DIV" & " = " & myReader1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQLtext = SQLtext & ",J0010 =  '" &
                        (Refer("JISY08F31", "J0010", "NENDO = '" & myReader1.Item("tb1_NENDO") & "'" & " And " &
                                                                                    "TCD" & " = " & myReader1.Item("tb1_TCD") & " And " &
                                                                                    "HCD" & " = " & myReader1.Item("tb1_HCD") & " And " &
                                                                                    "DIV" & " = " & myReader1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is stored as the remainder after J0012, J0014 and J0015 are taken from
                    ' J0011. For example, 10000 - 3000 - 2000 - 1000 = 4000.
                    SQLtext = SQLtext & ",J0013 =  " & (J0011 - J0012 - J0014 - J0015)
                    SQLtext = SQLtext & ",J0017 =  " & J0017
                    SQLtext = SQLtext & ",J0018 =  " & J0018
                    SQLtext = SQLtext & ",J0019 =  " & J0019
                    ' Keying on PKSEQ limits each UPDATE to the row just read.
                    SQLtext += " where PKSEQ = " & myReader1.Item("tb1_PKSEQ") & ";"

                    'SQL文の実行
                    _database.ExecuteSql(SQLtext)
                End While
            End If

            ' This point is reached only after every selected row has had its UPDATE executed.
            J070315F更1 = True

            ' Exit Function still runs the Finally block, so the reader is disposed on success.
            Exit Function

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name so the failing step can be traced.
            Throw New Exception("J070315F更1 " & ex.Message, ex)

        Finally
            ' The reader is disposed whether the method succeeds or fails, which releases it after
            ' the updates that ran while it was open.
            If myReader1 IsNot Nothing Then myReader1.Dispose()

        End Try

    End Function

End Class
