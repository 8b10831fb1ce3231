' Recalculates and prunes HENY08021A rows for the current FiscalYear and PrefectureNumber.
' H0702Z更23 turns each selected row's nine H2041 amounts into shares of a total built from
' HENY08021. It then spreads HENY08021's H2183 by those shares, multiplies the results by the nine
' H2046 values, and writes shares, amounts and totals back by PKSEQ. H0702Z更24 sets SEL on the
' same selection from a HENY08WK row count, and H0702Z更25 deletes every row of the year and
' prefecture whose SEL is 1, so what it removes depends on SEL having been set first. Each method
' returns True or throws an exception prefixed with its own name.
Imports BRINOVAN.Const.ClsCommonConst
Imports BRINOVAN.Const.ClsKousinHConst
Imports System.Web

Partial Public Class ClsKousinH

    '更新データチェック処理（保険者マスタ）
    Public Function H0702Z更23(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if the
        ' select fails before a reader is returned.
        Dim dataReader As System.Data.Odbc.OdbcDataReader = Nothing
        ' The function never actually returns False: it either reaches the True assignment after
        ' the loop or rethrows from the Catch.
        H0702Z更23 = False
        Dim sql As String
        'SQL文の編集()
        sql = "select "
        ' Every column is aliased with a tb1_ prefix and the loop reads values back by these alias
        ' names, so renaming a column here means renaming its dataReader lookup too.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"                 'PKSEQ
        sql = sql & ",tb1.NENDO as tb1_NENDO"                 '年度
        sql = sql & ",tb1.TUKI as tb1_TUKI"                   '月
        sql = sql & ",tb1.TCD as tb1_TCD"                     '都道府県番号
        sql = sql & ",tb1.HCD as tb1_HCD"                     '保険者番号
        sql = sql & ",tb1.DIV as tb1_DIV"                     '区分
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"               'CHKKEY
        sql = sql & ",tb1.H204101 as tb1_H204101"             'H2041-01
        sql = sql & ",tb1.H204102 as tb1_H204102"             'H2041-02
        sql = sql & ",tb1.H204103 as tb1_H204103"             'H2041-03
        sql = sql & ",tb1.H204104 as tb1_H204104"             'H2041-04
        sql = sql & ",tb1.H204105 as tb1_H204105"             'H2041-05
        sql = sql & ",tb1.H204106 as tb1_H204106"             'H2041-06
        sql = sql & ",tb1.H204107 as tb1_H204107"             'H2041-07
        sql = sql & ",tb1.H204108 as tb1_H204108"             'H2041-08
        sql = sql & ",tb1.H204109 as tb1_H204109"             'H2041-09
        sql = sql & ",tb1.H204201 as tb1_H204201"             'H2042-01
        sql = sql & ",tb1.H204202 as tb1_H204202"             'H2042-02
        sql = sql & ",tb1.H204203 as tb1_H204203"             'H2042-03
        sql = sql & ",tb1.H204204 as tb1_H204204"             'H2042-04
        sql = sql & ",tb1.H204205 as tb1_H204205"             'H2042-05
        sql = sql & ",tb1.H204206 as tb1_H204206"             'H2042-06
        sql = sql & ",tb1.H204207 as tb1_H204207"             'H2042-07
        sql = sql & ",tb1.H204208 as tb1_H204208"             'H2042-08
        sql = sql & ",tb1.H204209 as tb1_H204209"             'H2042-09
        sql = sql & ",tb1.H204301 as tb1_H204301"             'H2043-01
        sql = sql & ",tb1.H204302 as tb1_H204302"             'H2043-02
        sql = sql & ",tb1.H204303 as tb1_H204303"             'H2043-03
        sql = sql & ",tb1.H204304 as tb1_H204304"             'H2043-04
        sql = sql & ",tb1.H204305 as tb1_H204305"             'H2043-05
        sql = sql & ",tb1.H204306 as tb1_H204306"             'H2043-06
        sql = sql & ",tb1.H204307 as tb1_H204307"             'H2043-07
        sql = sql & ",tb1.H204308 as tb1_H204308"             'H2043-08
        sql = sql & ",tb1.H204309 as tb1_H204309"             'H2043-09
        sql = sql & ",tb1.H204601 as tb1_H204601"             'H2046-01
        sql = sql & ",tb1.H204602 as tb1_H204602"             'H2046-02
        sql = sql & ",tb1.H204603 as tb1_H204603"             'H2046-03
        sql = sql & ",tb1.H204604 as tb1_H204604"             'H2046-04
        sql = sql & ",tb1.H204605 as tb1_H204605"             'H2046-05
        sql = sql & ",tb1.H204606 as tb1_H204606"             'H2046-06
        sql = sql & ",tb1.H204607 as tb1_H204607"             'H2046-07
        sql = sql & ",tb1.H204608 as tb1_H204608"             'H2046-08
        sql = sql & ",tb1.H204609 as tb1_H204609"             'H2046-09
        sql = sql & ",tb1.H204701 as tb1_H204701"             'H2047-01
        sql = sql & ",tb1.H204702 as tb1_H204702"             'H2047-02
        sql = sql & ",tb1.H204703 as tb1_H204703"             'H2047-03
        sql = sql & ",tb1.H204704 as tb1_H204704"             'H2047-04
        sql = sql & ",tb1.H204705 as tb1_H204705"             'H2047-05
        sql = sql & ",tb1.H204706 as tb1_H204706"             'H2047-06
        sql = sql & ",tb1.H204707 as tb1_H204707"             'H2047-07
        sql = sql & ",tb1.H204708 as tb1_H204708"             'H2047-08
        sql = sql & ",tb1.H204709 as tb1_H204709"             'H2047-09
        sql = sql & ",tb1.H2171 as tb1_H2171"                 'H2171
        sql = sql & ",tb1.H2173 as tb1_H2173"                 'H2173
        sql = sql & ",tb1.H2177 as tb1_H2177"                 'H2177
        sql = sql & " from HENY08021A as tb1"
        ' FiscalYear is embedded as a quoted string while the prefecture and insurer numbers are
        ' embedded as bare numbers, matching how NENDO, TCD and HCD are compared in the Refer2
        ' conditions and the UPDATE below.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'  and "
        sql = sql & " tb1.TCD =  " & PrefectureNumber.ToString() & "  and "
        ' gikbn1 picks the selection mode: 0 limits rows to the current InsurerNumber, 1 takes
        ' every insurer whose 保険者マスタ row has SEL = 1, and any other value satisfies neither
        ' branch, so no rows are selected. Example: gikbn1 = 1 with insurer 301 (master SEL 1) and
        ' 302 (master SEL 0) processes only 301's rows.
        sql = sql & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and "
        ' Whatever the mode, only insurer numbers 300 through 887 inclusive are processed.
        sql = sql & " tb1.HCD between 300 and 887 "

        Try
            'SQL文の発行()
            dataReader = _database.ExecuteSql2(sql)
            ' With no matching rows nothing is updated and the method still returns True.
            If dataReader.HasRows = True Then
                'データあり
                Dim H204101G As Decimal
                Dim H204102G As Decimal
                Dim H204103G As Decimal
                Dim H204104G As Decimal
                Dim H204105G As Decimal
                Dim H204106G As Decimal
                Dim H204107G As Decimal
                Dim H204108G As Decimal
                Dim H204109G As Decimal
                Dim H204601G As Decimal
                Dim H204602G As Decimal
                Dim H204603G As Decimal
                Dim H204604G As Decimal
                Dim H204605G As Decimal
                Dim H204606G As Decimal
                Dim H204607G As Decimal
                Dim H204608G As Decimal
                Dim H204609G As Decimal
                ' Each row is handled on its own: read inputs, look up totals in HENY08021,
                ' compute, then build and run one UPDATE keyed on that row's PKSEQ. The UPDATE
                ' rewrites NENDO, TCD, HCD, DIV, CHKKEY and the H2041 and H2046 groups with the
                ' values just read, so only H2042, H2043, H2047, H2171, H2173 and H2177 change;
                ' CHKKEY has single quotes doubled so it stays a valid string literal.
                While (dataReader.Read())

                    ' Only the H2041 and H2046 groups are read as inputs; the H2042, H2043, H2047
                    ' and H217x columns in the select are overwritten by the UPDATE without being
                    ' read.
                    H204101G = dataReader("tb1_H204101") 'H2041-01
                    H204102G = dataReader("tb1_H204102") 'H2041-02
                    H204103G = dataReader("tb1_H204103") 'H2041-03
                    H204104G = dataReader("tb1_H204104") 'H2041-04
                    H204105G = dataReader("tb1_H204105") 'H2041-05
                    H204106G = dataReader("tb1_H204106") 'H2041-06
                    H204107G = dataReader("tb1_H204107") 'H2041-07
                    H204108G = dataReader("tb1_H204108") 'H2041-08
                    H204109G = dataReader("tb1_H204109") 'H2041-09
                    ' The H2046 values act as per-slot multipliers in the 詳細額 step and are written
                    ' back unchanged.
                    H204601G = dataReader("tb1_H204601") 'H2046-01
                    H204602G = dataReader("tb1_H204602") 'H2046-02
                    H204603G = dataReader("tb1_H204603") 'H2046-03
                    H204604G = dataReader("tb1_H204604") 'H2046-04
                    H204605G = dataReader("tb1_H204605") 'H2046-05
                    H204606G = dataReader("tb1_H204606") 'H2046-06
                    H204607G = dataReader("tb1_H204607") 'H2046-07
                    H204608G = dataReader("tb1_H204608") 'H2046-08
                    H204609G = dataReader("tb1_H204609") 'H2046-09


                    '介護納付金額算出_都道府県単位保険料率(H2117_1)(中点１)更新
                    'H2171 =H2041-01～H2041-09の和
                    Dim H1651 As Decimal = _
                        H204101G + H204102G + H204103G + H204104G + H204105G + H204106G + H204107G + H204108G + H204109G

                    '拠出金決定額算出（中点分）更新
                    Dim H1621 As Decimal = _
                        Refer2("HENY08021", "H2021+H2031+H2171", _
                            "NENDO = '" & dataReader("tb1_NENDO") & "'" _
                             & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                             & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                            , "") + H1651

                    ' H2183 is the amount spread across the nine slots, taken from HENY08021 with
                    ' the same year, prefecture and insurer condition as the H1621 lookup.
                    Dim H2183 As Decimal = _
                        Refer2("HENY08021", "H2183", _
                            "NENDO = '" & dataReader("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                            & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                            , "")

                    ' Each share is its slot's H2041 amount over H1621, truncated to four decimals
                    ' and stored in H2042-0n. H1621 is H2021+H2031+H2171 from HENY08021 plus
                    ' H1651, the sum of this row's nine H2041 values, which is also written to
                    ' H2171. A zero H1621 gives share 0 instead of dividing by zero. Example:
                    ' H204101 = 1 and H1621 = 3 give 0.33333..., stored as 0.3333.
                    Dim 按分10601_1 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204101G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_2 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204102G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_3 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204103G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_4 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204104G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_5 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204105G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_6 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204106G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_7 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204107G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_8 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204108G / H1621), 4, enmRoundType.ROUND_DOWN)
                    Dim 按分10601_9 As Decimal = _commonHelper.Round(If(H1621 = 0, 0, H204109G / H1621), 4, enmRoundType.ROUND_DOWN)

                    ' Each allocated amount is H2183 times the share, truncated to a whole number
                    ' and stored in H2043-0n; their sum becomes H2173. A share of 0 falls back to
                    ' the raw H2041 amount, which covers a zero H1621, a zero slot, and shares
                    ' truncated below 0.0001. Example: share 0.3333 with H2183 = 1000 gives 333.3,
                    ' stored as 333; H204105 = 5 with H1621 = 100000 gives share 0.00005,
                    ' truncated to 0, so 5 is kept.
                    Dim 按分20601_1 As Decimal = _commonHelper.Round(If(按分10601_1 = 0, H204101G, H2183 * 按分10601_1), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_2 As Decimal = _commonHelper.Round(If(按分10601_2 = 0, H204102G, H2183 * 按分10601_2), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_3 As Decimal = _commonHelper.Round(If(按分10601_3 = 0, H204103G, H2183 * 按分10601_3), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_4 As Decimal = _commonHelper.Round(If(按分10601_4 = 0, H204104G, H2183 * 按分10601_4), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_5 As Decimal = _commonHelper.Round(If(按分10601_5 = 0, H204105G, H2183 * 按分10601_5), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_6 As Decimal = _commonHelper.Round(If(按分10601_6 = 0, H204106G, H2183 * 按分10601_6), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_7 As Decimal = _commonHelper.Round(If(按分10601_7 = 0, H204107G, H2183 * 按分10601_7), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_8 As Decimal = _commonHelper.Round(If(按分10601_8 = 0, H204108G, H2183 * 按分10601_8), 0, enmRoundType.ROUND_DOWN)
                    Dim 按分20601_9 As Decimal = _commonHelper.Round(If(按分10601_9 = 0, H204109G, H2183 * 按分10601_9), 0, enmRoundType.ROUND_DOWN)

                    ' Each detail amount is the allocated amount times the matching H2046 value,
                    ' truncated to a whole number and stored in H2047-0n; their sum becomes H2177.
                    ' Because truncation happens per slot, H2177 can come out lower than
                    ' truncating the untruncated total. Example: 333 × 1.5 = 499.5, stored as 499.
                    Dim 詳細額_01 As Decimal = _commonHelper.Round(按分20601_1 * H204601G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_02 As Decimal = _commonHelper.Round(按分20601_2 * H204602G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_03 As Decimal = _commonHelper.Round(按分20601_3 * H204603G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_04 As Decimal = _commonHelper.Round(按分20601_4 * H204604G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_05 As Decimal = _commonHelper.Round(按分20601_5 * H204605G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_06 As Decimal = _commonHelper.Round(按分20601_6 * H204606G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_07 As Decimal = _commonHelper.Round(按分20601_7 * H204607G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_08 As Decimal = _commonHelper.Round(按分20601_8 * H204608G, 0, enmRoundType.ROUND_DOWN)
                    Dim 詳細額_09 As Decimal = _commonHelper.Round(按分20601_9 * H204609G, 0, enmRoundType.ROUND_DOWN)


                    'SQL文の編集
                    sql = "UPDATE HENY08021A SET "
                    'NENDO
                    sql += " NENDO = " & " '" & dataReader("tb1_NENDO") & "'"
                    'TCD
                    sql += ",TCD = " & " " & dataReader("tb1_TCD")
                    'HCD
                    sql += ",HCD = " & " " & dataReader("tb1_HCD")
                    'DIV
                    sql += ",DIV = " & " " & dataReader("tb1_DIV")
                    'CHKKEY
                    sql += ",CHKKEY = " & " '" & dataReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    'H204101
                    sql += ",H204101 = " & " " & H204101G
                    'H204102
                    sql += ",H204102 = " & " " & H204102G
                    'H204103
                    sql += ",H204103 = " & " " & H204103G
                    'H204104
                    sql += ",H204104 = " & " " & H204104G
                    'H204105
                    sql += ",H204105 = " & " " & H204105G
                    'H204106
                    sql += ",H204106 = " & " " & H204106G
                    'H204107
                    sql += ",H204107 = " & " " & H204107G
                    'H204108
                    sql += ",H204108 = " & " " & H204108G
                    'H204109
                    sql += ",H204109 = " & " " & H204109G

                    'H204201
                    sql += ",H204201 = " & " " & 按分10601_1
                    'H204202
                    sql += ",H204202 = " & " " & 按分10601_2
                    'H204203
                    sql += ",H204203 = " & " " & 按分10601_3
                    'H204204
                    sql += ",H204204 = " & " " & 按分10601_4
                    'H204205
                    sql += ",H204205 = " & " " & 按分10601_5
                    'H204206
                    sql += ",H204206 = " & " " & 按分10601_6
                    'H204207
                    sql += ",H204207 = " & " " & 按分10601_7
                    'H204208
                    sql += ",H204208 = " & " " & 按分10601_8
                    'H204209
                    sql += ",H204209 = " & " " & 按分10601_9

                    'H204301
                    sql += ",H204301 = " & " " & 按分20601_1
                    'H204302
                    sql += ",H204302 = " & " " & 按分20601_2
                    'H204303
                    sql += ",H204303 = " & " " & 按分20601_3
                    'H204304
                    sql += ",H204304 = " & " " & 按分20601_4
                    'H204305
                    sql += ",H204305 = " & " " & 按分20601_5
                    'H204306
                    sql += ",H204306 = " & " " & 按分20601_6
                    'H204307
                    sql += ",H204307 = " & " " & 按分20601_7
                    'H204308
                    sql += ",H204308 = " & " " & 按分20601_8
                    'H204309
                    sql += ",H204309 = " & " " & 按分20601_9

                    'H204601
                    sql += ",H204601 = " & " " & H204601G
                    'H204602
                    sql += ",H204602 = " & " " & H204602G
                    'H204603
                    sql += ",H204603 = " & " " & H204603G
                    'H204604
                    sql += ",H204604 = " & " " & H204604G
                    'H204605
                    sql += ",H204605 = " & " " & H204605G
                    'H204606
                    sql += ",H204606 = " & " " & H204606G
                    'H204607
                    sql += ",H204607 = " & " " & H204607G
                    'H204608
                    sql += ",H204608 = " & " " & H204608G
                    'H204609
                    sql += ",H204609 = " & " " & H204609G

                    'H204701
                    sql += ",H204701 = " & " " & 詳細額_01
                    'H204702
                    sql += ",H204702 = " & " " & 詳細額_02
                    'H204703
                    sql += ",H204703 = " & " " & 詳細額_03
                    'H204704
                    sql += ",H204704 = " & " " & 詳細額_04
                    'H204705
                    sql += ",H204705 = " & " " & 詳細額_05
                    'H204706
                    sql += ",H204706 = " & " " & 詳細額_06
                    'H204707
                    sql += ",H204707 = " & " " & 詳細額_07
                    'H204708
                    sql += ",H204708 = " & " " & 詳細額_08
                    'H204709
                    sql += ",H204709 = " & " " & 詳細額_09

                    'H2171
                    sql += ",H2171 = " & " " & H1651
                    'H2173
                    sql += ",H2173 = " & " " & 按分20601_1 + _
                        按分20601_2 + _
                        按分20601_3 + _
                        按分20601_4 + _
                        按分20601_5 + _
                        按分20601_6 + _
                        按分20601_7 + _
                        按分20601_8 + _
                        按分20601_9
                    'H2177
                    sql += ",H2177 = " & " " & 詳細額_01 + _
                        詳細額_02 + _
                        詳細額_03 + _
                        詳細額_04 + _
                        詳細額_05 + _
                        詳細額_06 + _
                        詳細額_07 + _
                        詳細額_08 + _
                        詳細額_09

                    'where
                    sql += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    'SQL実行
                    _database.ExecuteSql(sql)
                End While
            End If

            ' Reached only after every selected row has been updated; if an UPDATE throws, control
            ' jumps to the Catch and this method does no rollback of rows already changed.
            H0702Z更23 = True

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException so
            ' callers can tell which step failed.
            Throw New Exception("H0702Z更23 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader from the select is released even
            ' when an UPDATE throws.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try
    End Function

    '更新データチェック処理（保険者マスタ）
    Public Function H0702Z更24(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try, as in H0702Z更23, so the Finally block can dispose it.
        Dim dataReader As System.Data.Odbc.OdbcDataReader = Nothing
        H0702Z更24 = False
        Dim sql As String
        'SQL文の編集()
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"                 'PKSEQ
        sql = sql & ",tb1.NENDO as tb1_NENDO"                 '年度
        sql = sql & ",tb1.TCD as tb1_TCD"                     '都道府県番号
        sql = sql & ",tb1.HCD as tb1_HCD"                     '保険者番号
        sql = sql & ",tb1.SEL as tb1_SEL"                     'SEL
        sql = sql & " from HENY08021A as tb1"
        ' The selection repeats H0702Z更23's conditions exactly, including the gikbn1 modes and the
        ' 300 to 887 insurer range, so both methods work on the same HENY08021A rows for a given
        ' gikbn1.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'  and "
        sql = sql & " tb1.TCD =  " & PrefectureNumber.ToString() & "  and "
        ' The subquery reads SEL from 保険者マスタ, not the HENY08021A.SEL column this method writes, so
        ' the update does not change which rows are selected.
        sql = sql & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and "
        sql = sql & " tb1.HCD between 300 and 887 "

        Try
            'SQL文の発行()
            dataReader = _database.ExecuteSql2(sql)
            ' With no matching rows no SEL is written and the method still returns True.
            If dataReader.HasRows = True Then
                'データあり
                Dim activTblRowCount As Decimal
                ' Each row gets its own count and its own single-column UPDATE keyed on PKSEQ.
                While (dataReader.Read())

                    ' Counts HENY08WK rows with this row's year, prefecture and insurer. Fewer
                    ' than 10 sets SEL to 1, which marks the row for deletion by H0702Z更25; 10 or
                    ' more sets it to 0. Example: 9 rows give SEL 1, no rows also give 1, and 10
                    ' give 0.
                    activTblRowCount = Refer2("HENY08WK", "count(NENDO) as cnt", _
                        "NENDO = '" & dataReader("tb1_NENDO") & "'" _
                         & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                         & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                        , "")

                    'SQL文の編集
                    sql = "UPDATE HENY08021A SET "
                    'SEL
                    sql += " SEL = " & " " & If(activTblRowCount < 10, 1, 0)

                    'where
                    sql += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    'SQL実行
                    _database.ExecuteSql(sql)
                End While
            End If

            ' Reached only after every selected row's SEL has been written; earlier rows stay
            ' written if a later UPDATE fails.
            H0702Z更24 = True

        Catch ex As Exception
            ' Wraps the failure with the method name and keeps the original as InnerException, as
            ' in H0702Z更23.
            Throw New Exception("H0702Z更24 " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Deletes, in a single statement, every HENY08021A row for the current FiscalYear and
    ''' PrefectureNumber whose SEL is 1, regardless of insurer, gikbn1 or the 300 to 887 range used
    ''' by the other two methods.
    ''' </summary>
    Public Function H0702Z更25() As Boolean
        H0702Z更25 = False
        Dim sql As String 'SQL
        'SQL文の編集
        sql = "  Delete From HENY08021A as tb1 "
        sql = sql & " where tb1.NENDO ='" & FiscalYear & "' " & "and "
        sql = sql & " tb1.TCD = " & PrefectureNumber & " " & "and "
        sql = sql & " tb1.SEL = 1"

        Try
            ' No reader is opened here, so there is no Finally block; any failure is wrapped with
            ' the method name like the other two methods.
            _database.ExecuteSql(sql)

            H0702Z更25 = True
        Catch ex As Exception
            Throw New Exception("H0702Z更25 " & ex.Message, ex)
        End Try
    End Function

End Class
