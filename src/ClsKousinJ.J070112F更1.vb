Option Explicit On

Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Object

Partial Public Class ClsKousinJ

    '----------------------------------------------
    'JISY08F121更１  
    '----------------------------------------------
    Public Function J070112F更1(gikbn1 As Integer) As Boolean
        ' Declared before the Try and set to Nothing so the Finally block can test it; if
        ' ExecuteSql2 itself fails, no reader exists and nothing is disposed.
        Dim myReader As OdbcDataReader = Nothing
        ' flag becomes True only after the loop ends without error, and any failure leaves through
        ' the Catch block, so in effect the method returns True or throws.
        Dim flag As Boolean = False
        ' Every column gets a tb1_ alias, and the loop reads values only through these alias
        ' names, so a renamed alias breaks the matching myReader lookup.
        Dim sSql As String = "select "
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        sSql += ",tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"
        sSql += ",tb1.KBN as tb1_KBN"
        sSql += ",tb1.CHKKEY as tb1_CHKKEY"
        sSql += ",tb1.J0001 as tb1_J0001"
        sSql += ",tb1.J0002 as tb1_J0002"
        sSql += ",tb1.J0003 as tb1_J0003"
        sSql += ",tb1.J0004 as tb1_J0004"
        sSql += ",tb1.J0010 as tb1_J0010"
        sSql += ",tb1.J0011 as tb1_J0011"
        sSql += ",tb1.J0012 as tb1_J0012"
        sSql += ",tb1.J0013 as tb1_J0013"
        sSql += ",tb1.J0161 as tb1_J0161"
        sSql += ",tb1.J0014 as tb1_J0014"
        sSql += ",tb1.J0015 as tb1_J0015"
        sSql += ",tb1.J0016 as tb1_J0016"
        sSql += ",tb1.J0017 as tb1_J0017"
        sSql += ",tb1.J0018 as tb1_J0018"
        sSql += ",tb1.J0019 as tb1_J0019"
        sSql += ",tb1.入力フラグ as tb1_入力フラグ"
        sSql += " from JISY08KF711 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are unquoted numbers. gikbn1 = 0
        ' limits the rows to InsurerNumber, gikbn1 = 1 takes every insurer whose 保険者マスタ SEL is 1,
        ' and any other value matches no row. HCD 300 to 887 and KBN 7112 apply either way.
        sSql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sSql += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        sSql += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " "
        sSql += " and   " & gikbn1.ToString() & " = 0) "
        sSql += "or ( "
        sSql += "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) "
        sSql += " = 1  and   " & gikbn1.ToString() & "= 1)) "
        sSql += " and  tb1.HCD between 300 and 887 "
        sSql += " and  tb1.KBN = '7112' "

        Dim SqlStr As String
        Try
            '更新する
            'データ取り込み
            myReader = _database.ExecuteSql2(sSql)
            '取り込んだデータを１件づつ読み込む
            If myReader.HasRows Then
                ' Each row is processed on its own: its NENDO, TCD, HCD and DIV drive fresh
                ' lookups in JISY08F121, and its UPDATE is sent before the next Read.
                Do While myReader.Read
                    Dim kei97 As Decimal
                    Dim age As Decimal
                    Dim zr As Decimal
                    Dim kei1 As Decimal
                    Dim jhr As Decimal
                    ' hantei is J0001 of the JISY08F121 row that shares this row's NENDO, TCD, HCD
                    ' and DIV. It serves both as the recalculation test below and as the value
                    ' written back to J0001.
                    Dim hantei As String = Refer("JISY08F121", "J0001", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV"), "")
                    ' With no J0001 in JISY08F121 the row is recalculated and its flag resets to
                    ' 0. Otherwise the stored 入力フラグ is kept, and a nonzero flag keeps the stored
                    ' J0018/J0019.
                    If hantei = "" Then
                        kei97 = 0
                    Else
                        kei97 = myReader("tb1_入力フラグ")
                    End If
                    ' NENDO is converted to a Date and used only as the 年度 key of the 基礎率 lookup.
                    Dim tnendo As Date = myReader("tb1_NENDO")
                    ' These implicit Decimal conversions throw on a NULL column, and the Catch
                    ' block then wraps the error. sk, gk, tk and fk also build J0013 for every
                    ' row.
                    Dim sk As Decimal = myReader("tb1_J0011")
                    Dim gk As Decimal = myReader("tb1_J0012")
                    Dim hk As Decimal = myReader("tb1_J0161")
                    Dim tk As Decimal = myReader("tb1_J0014")
                    Dim fk As Decimal = myReader("tb1_J0015")
                    Dim zsk As Decimal = myReader("tb1_J0016")

                    ' The base rate for 区分コード 13 is rounded to 8 decimals before it enters zr.
                    Dim tbrt As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & tnendo & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' The JISY08F121 rate is rounded to 4 decimals. This rounded value is used in
                    ' kei1, zr and jhr, and it is the value stored in J0017, even for a manual
                    ' row.
                    Dim trt As Decimal = _common.Round(Refer2("JISY08F121", "J0017", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    ' Example: sk = 1000, tk = 200, trt = 0.5 gives kei1 = 400.
                    kei1 = If(kei97 = 0, _common.Round((sk - tk) * trt, 0, enmRoundType.ROUND_DOWN), myReader("tb1_J0018"))
                    ' Example: kei1 = 400, hk = 100, trt = 0.5, tbrt = 0.1 gives 280 - 50 + 40 =
                    ' 270.
                    zr = If(kei97 = 0, (_common.Round((kei1 * 7) / 10, 0, enmRoundType.ROUND_DOWN) _
                         - _common.Round(hk * trt, 0, enmRoundType.ROUND_DOWN)) + _common.Round(kei1 * tbrt, 0, enmRoundType.ROUND_DOWN), myReader("tb1_J0019"))

                    ' The sk - tk = 0 guard avoids dividing by zero. Example: sk - tk = 800, hk =
                    ' 100, zsk = 20, kei1 = 400 gives (560 - 100 + 20) / 800 = 0.6, then 0.6 * 400
                    ' = 240.
                    age = If(kei97 = 0, If(sk - tk = 0, 0, _common.Round((_common.Round(((_common.Round((sk - tk) * 7 / 10, 0, enmRoundType.ROUND_DOWN) _
                          - hk) + zsk) / (sk - tk), 8, enmRoundType.ROUND_OFF) * kei1), 0, enmRoundType.ROUND_DOWN)), myReader("tb1_J0019"))

                    ' jhr applies the rate to gk alone, with no 7/10 factor and no base-rate term.
                    ' Example: gk = 300 and trt = 0.5 give 150.
                    jhr = If(kei97 = 0, _common.Round(gk * trt, 0, enmRoundType.ROUND_DOWN), myReader("tb1_J0019"))

                    ' DIV is compared as a string, so it must be two digits with a leading zero.
                    ' "01"-"15" take zr, "16"-"30" take age, and anything else takes jhr. For a
                    ' manual row all three hold J0019.
                    Dim fkei1 As Decimal = If(myReader("tb1_DIV") >= "01" And myReader("tb1_DIV") <= "15", zr, If(myReader("tb1_DIV") >= "16" And myReader("tb1_DIV") <= "30", age, jhr))
                    '更新
                    SqlStr = "UPDATE JISY08KF711 SET "
                    ' Quotes are doubled so the text stays inside the SQL literal.
                    SqlStr += " J0001 =  '" & Replace(hantei, "'", "''") & "'"
                    ' J0002, J0003, J0004 and J0010 are copied from the same JISY08F121 row
                    ' through separate lookups, each repeating the four-part key, and they are
                    ' copied whatever the input flag is.
                    SqlStr += ",J0002 =  '" & Replace(Refer("JISY08F121", "J0002", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV"), ""), "'", "''") & "'"
                    SqlStr += ",J0003 =  '" & Replace(Refer("JISY08F121", "J0003", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV"), ""), "'", "''") & "'"
                    SqlStr += ",J0004 =  '" & Replace(Refer("JISY08F121", "J0004", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV"), ""), "'", "''") & "'"
                    SqlStr += ",J0010 =  '" & Replace(Refer("JISY08F121", "J0010", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV"), ""), "'", "''") & "'"
                    ' J0013 is recomputed even for manually entered rows.
                    SqlStr += ",J0013 =  " & sk - gk - tk - fk
                    SqlStr += ",J0017 =  " & trt
                    SqlStr += ",J0018 =  " & kei1
                    ' J0019 gets the result chosen by DIV, while J0018 gets kei1 whatever the DIV.
                    SqlStr += ",J0019 =  " & fkei1
                    SqlStr += ",入力フラグ =  " & kei97
                    ' PKSEQ is the only condition, so each statement changes exactly the row that
                    ' was just read.
                    SqlStr += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SqlStr)
                Loop
            End If
            ' A query with no rows also reaches this line, so True does not mean that any row was
            ' updated.
            flag = True
        Catch ex As Exception
            ' The method name is put in front of the message, and the original exception is kept
            ' as InnerException.
            Throw New Exception("J070112F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when an update fails.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return flag
    End Function

End Class
