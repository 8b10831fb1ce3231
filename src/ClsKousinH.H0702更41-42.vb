Option Strict Off
Partial Public Class ClsKousinH

    '2024/02/16 START チェックテーブル作成（国）追加に伴う処理

    Public Function H0702更41(ByVal gikbn1 As Integer) As Boolean
        ' The reader stays Nothing until the select succeeds, so the Finally block below can test
        ' it before disposing.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String
        ' Failures are rethrown rather than returned, so a caller sees either True or an
        ' exception, never this False.
        H0702更41 = False
        strSQL = ""
        ' Emptying HENY08WK first means it holds only the rows from this call. H0702更42 joins
        ' against this table, so this method must run before it for the same year and prefecture.
        _database.ExecuteSql("Delete From HENY08WK")
        ' The select reads one HENY101F41 row per line to be copied. Only the listed columns are
        ' used, and H0010 and H0017 are later stored under different column names.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO" 'ｹｲｻﾝ年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI" 'ｹｲｻﾝ月
        strSQL = strSQL & ",tb1.TCD as tb1_TCD" '都道府県番号
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.DIV as tb1_DIV" '0-18
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY" 'ﾁｪｯｸｷｰ
        strSQL = strSQL & ",tb1.H0001 as tb1_H0001" '指定数値
        strSQL = strSQL & ",tb1.H0002 as tb1_H0002" '人数単価
        strSQL = strSQL & ",tb1.H0003 as tb1_H0003" '％
        strSQL = strSQL & ",tb1.H0004 as tb1_H0004" '日数単価
        strSQL = strSQL & ",tb1.H0010 as tb1_H0010" '(登録)実施予定箇所数
        strSQL = strSQL & ",tb1.H0011 as tb1_H0011" '(登録)申請数
        strSQL = strSQL & ",tb1.H0014 as tb1_H0014" '妥協数
        strSQL = strSQL & ",tb1.H0017 as tb1_H0017" '調整率
        strSQL = strSQL & " from HENY101F41 as tb1"
        ' FiscalYear is embedded as a quoted string and PrefectureNumber as a bare number,
        ' matching how NENDO and TCD are compared.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " 'ｹｲｻﾝ年度
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " 'ＴＣＤ（パラメータより）
        '2024/02/19 START 抽出条件に「0=0」を追加（図らずもOracleの最適化動作を回避）
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" 'ＨＣＤ（パラメータより）
        ' gikbn1 picks the scope. With 0, only the row of InsurerNumber is taken. With 1, every
        ' insurer in the prefecture whose 保険者マスタ SEL is 1 is taken. Any other value makes both
        ' branches false, so nothing is selected and HENY08WK stays empty.
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        '2024/02/19 END
        '2024/02/16 END
        strSQL = strSQL & "  and  tb1.H0010<>''"    '2020/12/09 「実施予定箇所数（階数）」がブランク場合は出力対象外
        ' HCD outside 300 to 887 is dropped even when the insurer test above matches.
        strSQL = strSQL & "  and  tb1.HCD between 300 and 887"
        ' The literal 01 is the number 1, so DIV 1 through 18 are copied. Rows with DIV 19 and
        ' above are reached only as companion rows at DIV+18.
        strSQL = strSQL & "  and  tb1.DIV between 01 and 18"
        ' A row is kept if its own H0011 is nonzero or if its companion row (same year, prefecture
        ' and insurer, DIV 18 higher) has a nonzero H0011. For example, DIV 5 with H0011 = 0 is
        ' still copied when the DIV 23 row has H0011 = 4.
        strSQL = strSQL & "  and  (tb1.H0011<>0 or ( (select H0011 from HENY101F41 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) " '2020/03/24追加
        Try
            ' Each insert below is run through _database while this reader is still being read.
            dr = _database.ExecuteSql2(strSQL)
            ' With no matching rows, no insert runs and the method still returns True, leaving the
            ' work table empty.
            If dr.HasRows() = True Then
                While dr.Read = True
                    ' Exactly one HENY08WK row is inserted per source row. The eighteen columns
                    ' listed here pair in order with the eighteen values that follow.
                    strSQL = "insert into HENY08WK("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,DIV"
                    strSQL = strSQL & " ,GYO"
                    strSQL = strSQL & " ,CHKKEY"
                    strSQL = strSQL & " ,H0001"
                    strSQL = strSQL & " ,H0002"
                    strSQL = strSQL & " ,H0003"
                    strSQL = strSQL & " ,H0004"
                    strSQL = strSQL & " ,H0040"
                    strSQL = strSQL & " ,H0042"
                    strSQL = strSQL & " ,H0043"
                    strSQL = strSQL & " ,H0044"
                    strSQL = strSQL & " ,H0045"
                    strSQL = strSQL & " ,H0047"
                    strSQL = strSQL & " ,H0048"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    ' NENDO and DIV are written as quoted text. TCD and HCD are written unquoted
                    ' as numbers. TUKI is always null.
                    strSQL = strSQL & " '" & dr("tb1_NENDO") & "'"
                    strSQL = strSQL & ",null"
                    strSQL = strSQL & "," & dr("tb1_TCD").ToString
                    strSQL = strSQL & "," & dr("tb1_HCD").ToString
                    ' GYO comes next and is derived from DIV: values below 10 are kept, and 10 or
                    ' more get 6 added. So DIV 9 gives 9, DIV 10 gives 16, and DIV 18 gives 24.
                    strSQL = strSQL & ",'" & dr("tb1_DIV") & "'"
                    'GYO
                    strSQL = strSQL & "," & If(dr("tb1_DIV") >= 10, dr("tb1_DIV") + 6, dr("tb1_DIV"))
                    ' Doubling single quotes lets each text value sit inside a quoted SQL literal.
                    ' The source H0010 is written into H0040.
                    strSQL = strSQL & ",'" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",'" & dr("tb1_H0001").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",'" & dr("tb1_H0002").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",'" & dr("tb1_H0003").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",'" & dr("tb1_H0004").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",'" & dr("tb1_H0010").ToString.Replace("'", "''") & "'"
                    'H0042 @元データなし。というよりH0010とH0011-H0014の△分が対象なので、他で連動して使うかもしれないけどここでは不要と判断
                    '2020/03/27 H11-H14はデータ登録の妥協分のための計算でH0017を掛けないので下記修正
                    strSQL = strSQL & "," & (dr("tb1_H0011") - dr("tb1_H0014") + Refer2("HENY101F41", "H0011-H0014", "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "")) + 0
                    ' H0043 is always inserted as 0.
                    strSQL = strSQL & ",0"
                    'H0044@新しいエクセルの出力理論式では使われていない
                    strSQL = strSQL & ",0"
                    strSQL = strSQL & ",0"
                    ' The source H0017, forced to a number by adding 0, is stored as quoted text
                    ' in H0047.
                    strSQL = strSQL & ",'" & dr("tb1_H0017") + 0 & "'"
                    ' H0048 is always inserted as 0.
                    strSQL = strSQL & ",0"
                    strSQL = strSQL & ");"
                    ' Each insert runs on its own as soon as it is built, so an error partway
                    ' leaves the rows already written in HENY08WK.
                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' This is reached only after every selected row has been inserted.
            H0702更41 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H0702更41 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' H0702更42 copies the work rows made by H0702更41 into HENY08022. Each work row with DIV 1 to 7
    ''' updates the matching HENY08022 row for the same year, prefecture and insurer, writing the
    ''' values into columns whose names end in that DIV as two digits.
    ''' </summary>
    Public Function H0702更42(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String
        H0702更42 = False
        strSQL = ""
        strSQL = "select "
        ' PKSEQ is selected only to target the row in the UPDATE's where clause.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ" 'PKEY
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO" 'ｹｲｻﾝ年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI" 'ｹｲｻﾝ月
        strSQL = strSQL & ",tb1.TCD as tb1_TCD" '都道府県番号
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.DIV as tb1_DIV" '0-18
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY" 'ﾁｪｯｸｷｰ
        strSQL = strSQL & ",tb1.H4021 as tb1_H4021" '一般暴力団排除特記
        strSQL = strSQL & ",tb1.H4022 as tb1_H4022" '承諾内容:第三者提供
        strSQL = strSQL & ",tb1.H4023 as tb1_H4023" '承諾内容:外部委託
        strSQL = strSQL & ",tb1.H4031 as tb1_H4031" 'ﾃﾞｰﾀ記録管理条件（取扱070節１項）
        strSQL = strSQL & ",tb1.H4032 as tb1_H4032" 'ｽﾃｰｼﾞ記録管理条件（070節４項）
        strSQL = strSQL & ",tb1.H4033 as tb1_H4033" 'ﾃﾞｰﾀ記録:㎥（070節２項）
        strSQL = strSQL & ",tb1.H400101 as tb1_H400101" '全角１
        strSQL = strSQL & ",tb1.H400102 as tb1_H400102" '英数１
        strSQL = strSQL & ",tb1.H400103 as tb1_H400103" '半カナ１
        strSQL = strSQL & ",tb1.H400104 as tb1_H400104" '件数１
        strSQL = strSQL & ",tb1.H400105 as tb1_H400105" '申請件数内数1
        strSQL = strSQL & ",tb1.H400106 as tb1_H400106" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H400107 as tb1_H400107" '全半内容1
        strSQL = strSQL & ",tb1.H400201 as tb1_H400201" '全角２
        strSQL = strSQL & ",tb1.H400202 as tb1_H400202" '英数２
        strSQL = strSQL & ",tb1.H400203 as tb1_H400203" '半カナ２
        strSQL = strSQL & ",tb1.H400204 as tb1_H400204" '件数２
        strSQL = strSQL & ",tb1.H400205 as tb1_H400205" '申請件数内数2
        strSQL = strSQL & ",tb1.H400206 as tb1_H400206" '抽出項目内訳2
        strSQL = strSQL & ",tb1.H400207 as tb1_H400207" '全半内容2
        strSQL = strSQL & ",tb1.H400301 as tb1_H400301" '全角３
        strSQL = strSQL & ",tb1.H400302 as tb1_H400302" '英数３
        strSQL = strSQL & ",tb1.H400303 as tb1_H400303" '半カナ３
        strSQL = strSQL & ",tb1.H400304 as tb1_H400304" '件数３
        strSQL = strSQL & ",tb1.H400305 as tb1_H400305" '申請件数内数3
        strSQL = strSQL & ",tb1.H400306 as tb1_H400306" '抽出項目内訳3
        strSQL = strSQL & ",tb1.H400307 as tb1_H400307" '全半内容3
        strSQL = strSQL & ",tb1.H400401 as tb1_H400401" '全角４
        strSQL = strSQL & ",tb1.H400402 as tb1_H400402" '英数４
        strSQL = strSQL & ",tb1.H400403 as tb1_H400403" '半カナ４
        strSQL = strSQL & ",tb1.H400404 as tb1_H400404" '件数４
        strSQL = strSQL & ",tb1.H400405 as tb1_H400405" '申請件数内数4
        strSQL = strSQL & ",tb1.H400406 as tb1_H400406" '抽出項目内訳4
        strSQL = strSQL & ",tb1.H400407 as tb1_H400407" '全半内容4
        strSQL = strSQL & ",tb1.H404001 as tb1_H404001" '全角１
        strSQL = strSQL & ",tb1.H404002 as tb1_H404002" '英数１
        strSQL = strSQL & ",tb1.H404003 as tb1_H404003" '半カナ１
        strSQL = strSQL & ",tb1.H404004 as tb1_H404004" '件数１
        strSQL = strSQL & ",tb1.H404005 as tb1_H404005" '申請件数内数1
        strSQL = strSQL & ",tb1.H404006 as tb1_H404006" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H404007 as tb1_H404007" '全半内容1
        strSQL = strSQL & ",tb1.HGYO401 as tb1_HGYO401"
        strSQL = strSQL & ",tb1.HGYO402 as tb1_HGYO402"
        strSQL = strSQL & ",tb1.HGYO403 as tb1_HGYO403"
        strSQL = strSQL & ",tb1.HGYO404 as tb1_HGYO404"
        strSQL = strSQL & ",tb1.HGYO405 as tb1_HGYO405"
        strSQL = strSQL & ",tb1.HGYO406 as tb1_HGYO406"
        strSQL = strSQL & ",tb1.HGYO407 as tb1_HGYO407"
        strSQL = strSQL & ",tb1.H404101 as tb1_H404101" '全角１
        strSQL = strSQL & ",tb1.H404102 as tb1_H404102" '英数１
        strSQL = strSQL & ",tb1.H404103 as tb1_H404103" '半カナ１
        strSQL = strSQL & ",tb1.H404104 as tb1_H404104" '件数１
        strSQL = strSQL & ",tb1.H404105 as tb1_H404105" '申請件数内数1
        strSQL = strSQL & ",tb1.H404106 as tb1_H404106" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H404107 as tb1_H404107" '全半内容1
        strSQL = strSQL & ",tb1.H404201 as tb1_H404201" '全角１
        strSQL = strSQL & ",tb1.H404202 as tb1_H404202" '英数１
        strSQL = strSQL & ",tb1.H404203 as tb1_H404203" '半カナ１
        strSQL = strSQL & ",tb1.H404204 as tb1_H404204" '件数１
        strSQL = strSQL & ",tb1.H404205 as tb1_H404205" '申請件数内数1
        strSQL = strSQL & ",tb1.H404206 as tb1_H404206" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H404207 as tb1_H404207" '全半内容1
        strSQL = strSQL & ",tb1.H404301 as tb1_H404301" '全角１
        strSQL = strSQL & ",tb1.H404302 as tb1_H404302" '英数１
        strSQL = strSQL & ",tb1.H404303 as tb1_H404303" '半カナ１
        strSQL = strSQL & ",tb1.H404304 as tb1_H404304" '件数１
        strSQL = strSQL & ",tb1.H404305 as tb1_H404305" '申請件数内数1
        strSQL = strSQL & ",tb1.H404306 as tb1_H404306" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H404307 as tb1_H404307" '全半内容1
        strSQL = strSQL & ",tb1.H404601 as tb1_H404601" '全角１
        strSQL = strSQL & ",tb1.H404602 as tb1_H404602" '英数１
        strSQL = strSQL & ",tb1.H404603 as tb1_H404603" '半カナ１
        strSQL = strSQL & ",tb1.H404604 as tb1_H404604" '件数１
        strSQL = strSQL & ",tb1.H404605 as tb1_H404605" '申請件数内数1
        strSQL = strSQL & ",tb1.H404606 as tb1_H404606" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H404607 as tb1_H404607" '全半内容1
        strSQL = strSQL & ",tb1.H404701 as tb1_H404701" '全角１
        strSQL = strSQL & ",tb1.H404702 as tb1_H404702" '英数１
        strSQL = strSQL & ",tb1.H404703 as tb1_H404703" '半カナ１
        strSQL = strSQL & ",tb1.H404704 as tb1_H404704" '件数１
        strSQL = strSQL & ",tb1.H404705 as tb1_H404705" '申請件数内数1
        strSQL = strSQL & ",tb1.H404706 as tb1_H404706" '抽出項目内訳1
        strSQL = strSQL & ",tb1.H404707 as tb1_H404707" '全半内容1
        strSQL = strSQL & ",tb1.H4171 as tb1_H4171"
        strSQL = strSQL & ",tb1.H4173 as tb1_H4173"
        strSQL = strSQL & ",tb1.H4177 as tb1_H4177"
        strSQL = strSQL & ",tb1.H4181 as tb1_H4181"
        strSQL = strSQL & ",tb1.H4183 as tb1_H4183"
        strSQL = strSQL & ",tb1.H4187 as tb1_H4187"

        ' These tb2 columns come from HENY08WK as filled by H0702更41, where H0040 holds the source
        ' H0010 and H0047 holds the source H0017.
        strSQL = strSQL & ",tb2.DIV as tb2_DIV" '0-18
        strSQL = strSQL & ",tb2.H0001 as tb2_H0001" '指定数値
        strSQL = strSQL & ",tb2.H0002 as tb2_H0002" '人数単価
        strSQL = strSQL & ",tb2.H0003 as tb2_H0003" '％
        strSQL = strSQL & ",tb2.H0004 as tb2_H0004" '日数単価
        strSQL = strSQL & ",tb2.H0040 as tb2_H0040" '(登録)実施予定箇所数
        strSQL = strSQL & ",tb2.GYO as tb2_GYO"
        strSQL = strSQL & ",tb2.H0042 as tb2_H0042" '申請数
        strSQL = strSQL & ",tb2.H0047 as tb2_H0047" '対象者数

        strSQL = strSQL & " from HENY08022 as tb1"
        ' A HENY08022 row joins with every work row sharing its NENDO, TCD and HCD. One HENY08022
        ' row can therefore be returned several times, once per DIV, and each time it is updated
        ' in a different set of suffixed columns.
        strSQL = strSQL & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The year, prefecture and gikbn1 conditions repeat those of H0702更41, so both methods
        ' select the same insurers.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " 'ｹｲｻﾝ年度
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " 'ＴＣＤ（パラメータより）
        '2024/02/19 START 抽出条件に「0=0」を追加（図らずもOracleの最適化動作を回避）
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" 'ＨＣＤ（パラメータより）
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        '2024/02/19 END
        '2024/02/16 END
        strSQL = strSQL & " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD and tb2.DIV <= 7"
        Try
            ' As in H0702更41, each update is run while this reader is still open.
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows() = True Then
                While dr.Read = True
                    strSQL = "UPDATE HENY08022 SET "
                    ' These fields, and the H4171 to H4187 fields below, are set to the values
                    ' just read from the same row, so only the DIV-suffixed columns get new
                    ' content.
                    strSQL = strSQL & " NENDO =  " & "'" & dr("tb1_NENDO") & "'"
                    strSQL = strSQL & ",TCD =  " & dr("tb1_TCD")
                    strSQL = strSQL & ",HCD =  " & dr("tb1_HCD")
                    strSQL = strSQL & ",DIV =  " & dr("tb1_DIV")
                    strSQL = strSQL & ",CHKKEY =  " & "'" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",H4021 =  " & dr("tb1_H4021")
                    strSQL = strSQL & ",H4022 =  " & dr("tb1_H4022")
                    strSQL = strSQL & ",H4023 =  " & dr("tb1_H4023")
                    strSQL = strSQL & ",H4031 =  " & dr("tb1_H4031")
                    strSQL = strSQL & ",H4032 =  " & dr("tb1_H4032")
                    strSQL = strSQL & ",H4033 =  " & dr("tb1_H4033")
                    ' With Option Strict Off, the reader value is converted implicitly to Integer.
                    Dim DivNum As Integer = dr("tb2_DIV")
                    ' "d2" pads the DIV to two digits. For example, DIV 3 gives "03", so this sets
                    ' H400103, and the lines below set H400203, H400303, H400403, H404003,
                    ' HGYO403, H404103 and H404603.
                    strSQL = strSQL & ",H4001" & DivNum.ToString("d2") & "=" & "'" & dr("tb2_H0001").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",H4002" & DivNum.ToString("d2") & "=" & "'" & dr("tb2_H0002").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",H4003" & DivNum.ToString("d2") & "=" & "'" & dr("tb2_H0003").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",H4004" & DivNum.ToString("d2") & "=" & "'" & dr("tb2_H0004").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",H4040" & DivNum.ToString("d2") & "=" & "'" & dr("tb2_H0040").ToString.Replace("'", "''") & "'"
                    ' GYO, H0042 and H0047 are written unquoted as numbers. For DIV up to 7, GYO
                    ' equals DIV, because H0702更41 adds 6 only from DIV 10 upward.
                    strSQL = strSQL & ",HGYO4" & DivNum.ToString("d2") & "=" & dr("tb2_GYO")
                    strSQL = strSQL & ",H4041" & DivNum.ToString("d2") & "=" & dr("tb2_H0042") '申請数
                    strSQL = strSQL & ",H4046" & DivNum.ToString("d2") & "=" & dr("tb2_H0047") '対象者数
                    strSQL = strSQL & ",H4171 =  " & dr("tb1_H4171")
                    strSQL = strSQL & ",H4173 =  " & dr("tb1_H4173")
                    strSQL = strSQL & ",H4177 =  " & dr("tb1_H4177")
                    strSQL = strSQL & ",H4181 =  " & dr("tb1_H4181")
                    strSQL = strSQL & ",H4183 =  " & dr("tb1_H4183")
                    strSQL = strSQL & ",H4187 =  " & dr("tb1_H4187")
                    ' Matching on PKSEQ limits each statement to the exact HENY08022 row that was
                    ' read.
                    strSQL = strSQL & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' True is set only after every joined row has been written back.
            H0702更42 = True
        Catch ex As Exception
            ' The exception is wrapped the same way as in H0702更41, keeping the original as the
            ' inner exception.
            Throw New Exception("H0702更42 " & ex.Message, ex)
        Finally
            ' The reader is released on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
End Class
