' Recalculates derived figures for the rows of JISY08F121 in one fiscal year and prefecture, and
' writes them back. J07011F更1 reads the matching rows through an ODBC reader. For each row it
' looks up rates with Refer2 and a name with Refer, derives counts and amounts with _common.Round,
' and sends one UPDATE keyed by PKSEQ through _database.ExecuteSql. FiscalYear, PrefectureNumber
' and InsurerNumber must be set before the call, because they are spliced into the selection.
' Failures come back as exceptions prefixed with the method name, not as a False return.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    'DB関連

    '　　 ' 機能      : J07011F更新処理１
    '　　 ' 返り値    : True=正常、False=異常
    '　　 ' 引数      : gikbn1 ＝ 0:単項目チェック以外 1:単項目チェック
    Public Function J07011F更1(ByVal gikbn1 As Integer) As Boolean

        Dim rc As OdbcDataReader = Nothing
        ' Stays False unless every row has been processed without an exception.
        J07011F更1 = False

        'SQL文の編集
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & ",tb1.入力フラグ as tb1_入力フラグ"
        strSQL = strSQL & " from JISY08F121 as tb1"
        ' With gikbn1 = 0, the row must belong to InsurerNumber. With gikbn1 = 1, it must belong
        ' to any insurer whose 保険者マスタ SEL is 1. The test on gikbn1 runs inside the SQL, so any
        ' other value selects no rows. HCD is also limited to 1 through 887.
        strSQL = strSQL & " " _
                & " where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and " _
                & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( " _
                & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                & " and   " & gikbn1.ToString & "= 1))" _
                & " " _
                & " and  tb1.HCD between 001 and 887 "

        Try

            'SQL
            rc = _database.ExecuteSql2(strSQL)

            ' With no matching rows nothing is updated, yet the method still returns True.
            If rc.HasRows Then

                '該当データあり
                While rc.Read

                    '変数へ
                    Dim tb1_NENDO As Date = rc("tb1_NENDO")
                    Dim tb1_HCD As Decimal = rc("tb1_HCD")
                    ' A null J0001 is treated as an empty string; the quote-doubled copy is used
                    ' wherever the code is embedded in SQL literals.
                    Dim tb1_J0001 As String = If(IsDBNull(rc("tb1_J0001")), "", rc("tb1_J0001"))
                    Dim tb1_J0001Sql As String = tb1_J0001.Replace("'", "''")
                    ' An empty J0001 forces the flag to 0 whatever is stored, so the calculated
                    ' branches below apply and 0 is written back.
                    Dim tb1_入力フラグ As Decimal = If(tb1_J0001 = "", 0, rc("tb1_入力フラグ"))
                    Dim tb1_J0011 As Decimal = rc("tb1_J0011")
                    Dim tb1_J0012 As Decimal = rc("tb1_J0012")
                    Dim tb1_J0161 As Decimal = rc("tb1_J0161")
                    Dim tb1_J0014 As Decimal = rc("tb1_J0014")
                    Dim tb1_J0015 As Decimal = rc("tb1_J0015")
                    Dim tb1_J0016 As Decimal = rc("tb1_J0016")

                    'J0171	保険料率（一般）
                    Dim J0171 As Decimal = If(tb1_HCD >= 1 And tb1_HCD <= 299, Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 09", ""),
                              If(tb1_HCD >= 300 And tb1_HCD <= 887, Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 0))

                    ' The adjustment rate for this row's business code in the same year. It is
                    ' also stored into J0017 by the update.
                    Dim J0020 As Decimal = Refer2("附表事業名", "調整率",
                                                "NENDO = '" & tb1_NENDO & "' And 区分 = 2 And CD = '" & tb1_J0001Sql & "'", "")  'J0020	対象事業

                    'J0018	加入者数（高齢受給者分）        ：入力フラグ=0:計算（小数点第１位四捨五入） / 入力フラグ=1:取込みデータ
                    Dim tb1_J0018 As Decimal = If(tb1_入力フラグ = 0, _common.Round((tb1_J0011 - tb1_J0014) * J0020, 0, enmRoundType.ROUND_DOWN), rc("tb1_J0018"))    '計算
                    'J0022	加入者数（被保険者）：被保険者数＊０．７（小数点第２位以下切時）
                    Dim J0022 = _common.Round(tb1_J0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN)
                    'J0023	算定対象事業費×対象事業
                    Dim J0023 = _common.Round(tb1_J0161 * J0020, 0, enmRoundType.ROUND_DOWN)
                    '保険料率（一般）×加入者数（高齢受給者分）
                    Dim 保険料額 As Decimal = _common.Round(tb1_J0018 * J0171, 0, enmRoundType.ROUND_DOWN)

                    'J0024	標準負担額減額：被保険者-国保団体連合会委託共同事業負担金対象医療費　0.7の按分計算
                    Dim K6025分子 As Decimal = (_common.Round(((tb1_J0011) - tb1_J0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - tb1_J0161) + tb1_J0016
                    ' Guards against division by zero when J0011 equals J0014. Example: J0011=100,
                    ' J0014=20, J0161=10, J0016=4 gives a numerator of 56-10+4=50, so K6025 =
                    ' 50/80 = 0.625, kept to 8 decimals.
                    Dim K6025 As Decimal = If((tb1_J0011 - tb1_J0014) = 0, 0, _common.Round(K6025分子 / (tb1_J0011 - tb1_J0014), 8, enmRoundType.ROUND_OFF))

                    'J0024	標準負担額減額：K6025*J0018
                    Dim J0024 As Decimal = _common.Round(K6025 * tb1_J0018, 0, enmRoundType.ROUND_DOWN)

                    'J0019	事業費納付金賦課額（加入者データ）
                    Dim J0019 As Decimal = If(tb1_入力フラグ = 0, J0022 - J0023 + 保険料額, rc("tb1_J0019"))   '計算
                    'J0025	介護納付金賦課額（加入者データ） 
                    Dim J0025 As Decimal = If(tb1_入力フラグ = 0, J0024, rc("tb1_J0019"))   '計算
                    'J0021	出産育児一時金等（３分の１）（小数点第１位四捨五入）
                    Dim J0021 As Decimal = If(tb1_入力フラグ = 0, _common.Round(tb1_J0012 * J0020, 0, enmRoundType.ROUND_DOWN), rc("tb1_J0019"))   '計算

                    ' DIV picks which figure lands in J0019. For example, DIV 10 takes J0019, DIV
                    ' 20 takes J0025, and DIV 31 or 0 takes J0021.
                    Dim tb1_J0019 As Decimal = If(rc("tb1_DIV") >= 1 And rc("tb1_DIV") <= 15, J0019,
                                   If(rc("tb1_DIV") >= 16 And rc("tb1_DIV") <= 30, J0025, J0021))

#Region "●JISY08T121"
                    strSQL = "UPDATE JISY08F121 SET "
                    strSQL = strSQL & " J0001 =  '" & tb1_J0001Sql & "'"
                    ' A non-empty code is split into three 2-character parts, e.g. "ABCDEF" gives
                    ' "AB", "CD", "EF". A code shorter than 6 characters makes Substring throw,
                    ' which aborts the whole run through the Catch.
                    If tb1_J0001 = "" Then
                        strSQL = strSQL & ",J0002 =  ''"
                        strSQL = strSQL & ",J0003 =  ''"
                        strSQL = strSQL & ",J0004 =  ''"
                    Else
                        strSQL = strSQL & ",J0002 =  '" & tb1_J0001.Substring(0, 2).Replace("'", "''") & "'"
                        strSQL = strSQL & ",J0003 =  '" & tb1_J0001.Substring(2, 2).Replace("'", "''") & "'"
                        strSQL = strSQL & ",J0004 =  '" & tb1_J0001.Substring(4, 2).Replace("'", "''") & "'"
                    End If
                    ' The leading "" & turns a Nothing result from Refer into an empty string
                    ' before Replace.
                    strSQL = strSQL & ",J0010 =  '" & ("" & Refer("附表事業名", "中名称", "NENDO = '" & tb1_NENDO & "' And 区分 = 2 And CD = '" & tb1_J0001Sql & "'", "")).Replace("'", "''") & "'"        '附表事業名．中名称
                    ' Stored as J0011 minus J0012, J0014 and J0015, computed afresh for every row.
                    strSQL = strSQL & ",J0013 =  " & (tb1_J0011 - tb1_J0012 - tb1_J0014 - tb1_J0015)         'J0013	算定対象者数（一般）
                    strSQL = strSQL & ",J0017 =  " & J0020         'J0020	対象事業
                    strSQL = strSQL & ",J0018 =  " & tb1_J0018         'J0018	加入者数（高額受給者）
                    strSQL = strSQL & ",J0019 =  " & tb1_J0019         '計算：事業費納付金賦課額（加入者データ）
                    strSQL = strSQL & ",入力フラグ =  " & tb1_入力フラグ
                    ' Each UPDATE targets only the row just read, identified by its PKSEQ.
                    strSQL &= " where PKSEQ = " & rc("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSQL)

#End Region


                End While


            End If


            ' Reached only after the loop finishes, so rows updated before a failure remain
            ' written even though an exception is raised.
            J07011F更1 = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception("J07011F更1 " & ex.Message, ex)
        Finally
            ' The reader is released on both success and failure.
            If rc IsNot Nothing Then
                rc.Dispose()
            End If
        End Try

    End Function

End Class
