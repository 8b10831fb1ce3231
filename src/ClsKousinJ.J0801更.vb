' Recomputes the estimated-amount columns of JISY091 for one fiscal year and prefecture and writes
' them back row by row. One SELECT picks the rows: either a single insurer or every insurer
' flagged in 保険者マスタ, depending on the argument. A reader then walks the rows in order. For each
' row, stored amounts are combined with values fetched from JISY09F12 and a rate from 基礎率, and the
' ten 入力フラグ columns decide, group by group, whether an estimate is recalculated or the stored
' figure is kept. The results go into one UPDATE keyed on PKSEQ, which runs through _database
' before the next row is read.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Rows are chosen by gikbn1. With 0, only rows for the current InsurerNumber are chosen; with
    ''' 1, only rows whose insurer has SEL = 1 in 保険者マスタ. Any other value matches no row, so nothing
    ''' is updated and True is still returned. Failures are not reported through the return value;
    ''' they arrive as a wrapped exception.
    ''' </summary>
    Function J0801更(ByVal gikbn1 As Integer) As Boolean
        '事業分・共同分・組合分データテーブル保存処理
        '        引数 I/ｸﾞﾛｰﾊﾞﾙ.年度
        '             I/ｸﾞﾛｰﾊﾞﾙ.都道府県番号
        '             I/ｸﾞﾛｰﾊﾞﾙ.保険者番号
        '             I/データ(見込額,確定額入り)
        '        戻値 O/True=成功,False=失敗

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' This stays False until the whole loop has finished, because True is assigned only after
        ' the last UPDATE has run.
        J0801更 = False

        Dim strSQL As String
        Dim strUpdata As String
        ' Every selected column is aliased with a tb1_ prefix, and the loop reads columns only
        ' through these aliases, so renaming an alias here means changing the matching dr.Item
        ' call too.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"          'シーケンス
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"          '年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"            '月
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"              '都道府県コード
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"              '保険者番号
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"              '事業分 1事業分 2共同分 3組合
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"        '照合キー

        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"          '除外診療費　率
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"          '診療費　入院
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"          '診療費　入院外
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"          '診療費　合計
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"          '食事栄養　率
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"          '食事栄養　医科入院
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"          '食事栄養　入院外
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"          '食事栄養　調剤
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"          '病床数　医科入院
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"          '病床数　医科入院外

        strSQL = strSQL & ",tb1.J0021 as tb1_J0021"          '延べ入院日数　医科７５歳以上
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022"          '延べ入院日数　７５歳未満
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023"          '延べ入院日数　老人保健　中途
        strSQL = strSQL & ",tb1.J0024 as tb1_J0024"          '延べ入院外数　７５歳以上
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025"          '延べ入院外数　７５歳未満
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026"          '延べ入院外数　老人保健　中途
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027"          '延べ入院外数　老人保健　全部
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028"          '診療費　入院　②一般
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029"          '整理欄　②同左（24行目）

        strSQL = strSQL & ",tb1.J0031 as tb1_J0031"          '診療費　入院　７５歳以上
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032"          '食事栄養　７５歳以上
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"          '   〃　　　　　財政
        strSQL = strSQL & ",tb1.J0034 as tb1_J0034"          '   〃　　　　　一般
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035"          '   〃　　　　　時点
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036"          '   〃　　　　　老人
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037"          '   〃　　　　　日雇
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038"          '   〃　　　　　計
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039"          '   〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"          '診療費　入院　７５歳未満
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"          '食事栄養　７５歳未満
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043"          '   〃　　　　　財政
        strSQL = strSQL & ",tb1.J0044 as tb1_J0044"          '   〃　　　　　一般
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"          '   〃　　　　　時点
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046"          '   〃　　　　　老人
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047"          '   〃　　　　　日雇
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048"          '   〃　　　　　計
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049"          '   〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0051 as tb1_J0051"          '診療費　老人　　①一般
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052"          '食事栄養　①同左（32行目）
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"          '   〃　　　　　財政
        strSQL = strSQL & ",tb1.J0054 as tb1_J0054"          '   〃　　　　　一般
        strSQL = strSQL & ",tb1.J0055 as tb1_J0055"          '   〃　　　　　時点
        strSQL = strSQL & ",tb1.J0056 as tb1_J0056"          '   〃　　　　　老人
        strSQL = strSQL & ",tb1.J0057 as tb1_J0057"          '   〃　　　　　日雇
        strSQL = strSQL & ",tb1.J0058 as tb1_J0058"          '   〃　　　　　計
        strSQL = strSQL & ",tb1.J0059 as tb1_J0059"          '   〃　　　　　見込額
        strSQL = strSQL & ",tb1.J0061 as tb1_J0061"          '整理欄　①+②＋③
        strSQL = strSQL & ",tb1.J0062 as tb1_J0062"          '　〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0071 as tb1_J0071"          '診療費　老人保健　中途
        strSQL = strSQL & ",tb1.J0072 as tb1_J0072"          '食事栄養　　　〃　　　　　中途
        strSQL = strSQL & ",tb1.J0073 as tb1_J0073"          '   〃　　　　　財政
        strSQL = strSQL & ",tb1.J0075 as tb1_J0075"          '診療費　老人保健　全部
        strSQL = strSQL & ",tb1.J0076 as tb1_J0076"          '食事栄養　　　〃　　　　　全部
        strSQL = strSQL & ",tb1.J0078 as tb1_J0078"          '　〃　　　　　計
        strSQL = strSQL & ",tb1.J0079 as tb1_J0079"          '　〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0081 as tb1_J0081"          '診療費　訪問看護療養費　医科診療
        strSQL = strSQL & ",tb1.J0082 as tb1_J0082"          '   〃　　　　　歯科診療
        strSQL = strSQL & ",tb1.J0083 as tb1_J0083"          '   〃　　　　　その他
        strSQL = strSQL & ",tb1.J0085 as tb1_J0085"          '   〃　　　　　食事療養費
        strSQL = strSQL & ",tb1.J0086 as tb1_J0086"          '   〃　　　　　　計
        strSQL = strSQL & ",tb1.J0088 as tb1_J0088"          '整理欄内　訪問調剤　点数
        strSQL = strSQL & ",tb1.J0089 as tb1_J0089"          '整理欄　　〃　　　　　円（推計）

        strSQL = strSQL & ",tb1.J0091 as tb1_J0091"          '診療費　その他　　医科
        strSQL = strSQL & ",tb1.J0092 as tb1_J0092"          '食事栄養　　　〃　　　　　医科
        strSQL = strSQL & ",tb1.J0093 as tb1_J0093"
        strSQL = strSQL & ",tb1.J0095 as tb1_J0095"          '   〃　　　　　歯科
        strSQL = strSQL & ",tb1.J0096 as tb1_J0096"          '食事栄養　　　〃　　　　　歯科
        strSQL = strSQL & ",tb1.J0098 as tb1_J0098"          '   〃　　　　　計
        strSQL = strSQL & ",tb1.J0099 as tb1_J0099"          '　〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0101 as tb1_J0101"          '診療費　療養費　　①一般
        strSQL = strSQL & ",tb1.J0102 as tb1_J0102"          '食事栄養　　　〃　　　　　①
        strSQL = strSQL & ",tb1.J0103 as tb1_J0103"          '   〃　　　　　❷不法
        strSQL = strSQL & ",tb1.J0105 as tb1_J0105"          '診療費　　　　〃　　　　　❷
        strSQL = strSQL & ",tb1.J0106 as tb1_J0106"          '食事栄養　　　〃　　　　　❷
        strSQL = strSQL & ",tb1.J0108 as tb1_J0108"          '　〃　　　　　計
        strSQL = strSQL & ",tb1.J0109 as tb1_J0109"          '　〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0111 as tb1_J0111"          '診療費　移送費　　一般
        strSQL = strSQL & ",tb1.J0112 as tb1_J0112"          '食事栄養　　　〃　　　　　一般
        strSQL = strSQL & ",tb1.J0113 as tb1_J0113"          '   〃　　　　　財政
        strSQL = strSQL & ",tb1.J0115 as tb1_J0115"          '診療費　　　　〃　　　　　❷
        strSQL = strSQL & ",tb1.J0116 as tb1_J0116"          '食事栄養　　　〃　　　　　❷
        strSQL = strSQL & ",tb1.J0118 as tb1_J0118"          '　〃　　　　　計
        strSQL = strSQL & ",tb1.J0119 as tb1_J0119"          '　〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0121 as tb1_J0121"          '整理欄　　 　計　　　にの４つ
        strSQL = strSQL & ",tb1.J0122 as tb1_J0122"          '　〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0131 as tb1_J0131"          '診療費　出産育児諸費　入院　出産育児一時金　　　
        strSQL = strSQL & ",tb1.J0132 as tb1_J0132"          '   〃　　　　　出産費
        strSQL = strSQL & ",tb1.J0133 as tb1_J0133"          '   〃　　　　　葬祭費
        strSQL = strSQL & ",tb1.J0134 as tb1_J0134"          '   〃　　　　　食事標準負担額
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135"          '   〃　　　　　入院時食事療養費
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136"          '   〃　　　　　一部負担相当額　還付額
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137"          '   〃　　　　　　　　　　　　　　　　療養給付費
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138"          '   〃　　　　　計
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139"          '   〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0141 as tb1_J0141"          '診療費　出産育児諸費　出産費　　出産育児一時金
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142"          '   〃　　　　　葬祭費　　出産費
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143"          '   〃　　　　　葬祭費　　葬祭費
        strSQL = strSQL & ",tb1.J0144 as tb1_J0144"          '   〃　　　　　葬祭費　　食事標準負担額
        strSQL = strSQL & ",tb1.J0145 as tb1_J0145"          '   〃　　　　　葬祭費　　入院時食事療養費
        strSQL = strSQL & ",tb1.J0146 as tb1_J0146"          '   〃　　　　　葬祭費　　一部負担相当額　還付額
        strSQL = strSQL & ",tb1.J0147 as tb1_J0147"          '   〃　　　　　葬祭費　　　〃　　　　　給付額
        strSQL = strSQL & ",tb1.J0148 as tb1_J0148"          '   〃　　　　　計
        strSQL = strSQL & ",tb1.J0149 as tb1_J0149"          '   〃　　　　　見込額

        strSQL = strSQL & ",tb1.J0151 as tb1_J0151"          '整理欄　　　計
        strSQL = strSQL & ",tb1.J0152 as tb1_J0152"          '　〃　　　　見込額

        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"          '訪問看護療養費　　　入院
        strSQL = strSQL & ",tb1.J0162 as tb1_J0162"          '   〃　　　　　　　　　外来
        strSQL = strSQL & ",tb1.J0163 as tb1_J0163"          '   〃　　　　　　　　　計
        strSQL = strSQL & ",tb1.J0165 as tb1_J0165"          '　〃　　　　　うち食事療養　入院
        strSQL = strSQL & ",tb1.J0166 as tb1_J0166"          '   〃　　　　　　　　　外来
        strSQL = strSQL & ",tb1.J0167 as tb1_J0167"          '   〃　　　　　　　　　計
        strSQL = strSQL & ",tb1.J0168 as tb1_J0168"          '   〃　　　　　　　　　見込額
        strSQL = strSQL & ",tb1.J0169 as tb1_J0169"

        strSQL = strSQL & ",tb1.J0171 as tb1_J0171"          '訪問調剤　診療費　医科診療
        strSQL = strSQL & ",tb1.J0172 as tb1_J0172"          '   〃　　　　　　　　歯科診療
        strSQL = strSQL & ",tb1.J0173 as tb1_J0173"          '   〃　　　　　　　　　計
        strSQL = strSQL & ",tb1.J0175 as tb1_J0175"          '訪問調剤　食事療養費　医科診療
        strSQL = strSQL & ",tb1.J0176 as tb1_J0176"          '   〃　　　　　　　　歯科診療
        strSQL = strSQL & ",tb1.J0177 as tb1_J0177"          '   〃　　　　　　　　　計
        strSQL = strSQL & ",tb1.J0178 as tb1_J0178"          '   〃　　　　　　　　　見込額
        strSQL = strSQL & ",tb1.J0179 as tb1_J0179"          '   〃　　　　　うち見込額

        strSQL = strSQL & ",tb1.J0181 as tb1_J0181"
        strSQL = strSQL & ",tb1.J0182 as tb1_J0182"
        strSQL = strSQL & ",tb1.J0191 as tb1_J0191"
        strSQL = strSQL & ",tb1.J0192 as tb1_J0192"
        strSQL = strSQL & ",tb1.J0193 as tb1_J0193"

        '入力フラグ
        strSQL = strSQL & ",tb1.入力フラグ01 as tb1_入力フラグ01"
        strSQL = strSQL & ",tb1.入力フラグ02 as tb1_入力フラグ02"
        strSQL = strSQL & ",tb1.入力フラグ03 as tb1_入力フラグ03"
        strSQL = strSQL & ",tb1.入力フラグ04 as tb1_入力フラグ04"
        strSQL = strSQL & ",tb1.入力フラグ05 as tb1_入力フラグ05"
        strSQL = strSQL & ",tb1.入力フラグ06 as tb1_入力フラグ06"
        strSQL = strSQL & ",tb1.入力フラグ07 as tb1_入力フラグ07"
        strSQL = strSQL & ",tb1.入力フラグ08 as tb1_入力フラグ08"
        strSQL = strSQL & ",tb1.入力フラグ09 as tb1_入力フラグ09"
        strSQL = strSQL & ",tb1.入力フラグ10 as tb1_入力フラグ10"

        strSQL = strSQL & " from JISY091 as tb1"
        ' FiscalYear is compared as quoted text, while PrefectureNumber and InsurerNumber are
        ' inserted as bare numbers.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is inserted as a literal on both sides of the OR, so each branch becomes a
        ' constant test. With 0, only rows where HCD = InsurerNumber pass; with 1, only rows whose
        ' insurer has SEL = 1 pass. Both branches still require the year and prefecture above.
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        ' The subquery is correlated on the outer row's TCD and HCD and is compared to 1, so it
        ' has to yield a single SEL value for each insurer.
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 "
        strSQL = strSQL & " and " & "  " & gikbn1.ToString & "" & "= 1))"
        '付加１号と２号は集約に含む
        strSQL = strSQL & "  and " & " tb1.HCD between 300 and 887 "
        Try
            ' The reader stays open for the whole loop; each row's UPDATE goes through the
            ' separate ExecuteSql call while this reader is still open.
            dr = _database.ExecuteSql2(strSQL)

            ' When no row matches, the loop is skipped and the function still returns True.
            If dr.HasRows Then
                ' The loop repeats until Read returns False, so each returned row is processed
                ' once, in the order the database delivers it.
                Do Until dr.Read <> True
                    ' NENDO is converted to Date here, and the 基礎率 lookup below compares 年度
                    ' against this converted value, not the raw column.
                    Dim R年度 As Date = dr.Item("tb1_NENDO")
                    ' Each read assigns an Object to a Decimal by implicit conversion. A NULL in
                    ' any of these columns cannot convert, so it throws and ends the run in the
                    ' Catch below.
                    Dim a101入院医 As Decimal = dr.Item("tb1_J0011")                                    '診療費　入院
                    Dim a102入院外医 As Decimal = dr.Item("tb1_J0012")                                   '診療費　入院外
                    Dim a104入院食 As Decimal = dr.Item("tb1_J0015")                                    '食事栄養　医科入院
                    Dim a105入院外食 As Decimal = dr.Item("tb1_J0016")                                   '食事栄養　入院外
                    Dim a106調剤食 As Decimal = dr.Item("tb1_J0017")                                    '食事栄養　調剤
                    ' Each Refer2 call reads one column from the JISY09F12 row with the same
                    ' NENDO, TCD and HCD as the current row. The 08/09 pairs (J1508/J1509 here,
                    ' then J25xx, J35xx and J45xx) are both written to the 整理 columns and added
                    ' into the block totals.
                    Dim a107整理入院 As Decimal = Refer2("JISY09F12", "J1508", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a108整理入院外 As Decimal = Refer2("JISY09F12", "J1509", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a111入院病 As Decimal = dr.Item("tb1_J0031")                                    '診療費　入院　７５歳以上
                    Dim a112入院外病 As Decimal = dr.Item("tb1_J0032")                                   '食事栄養　７５歳以上
                    Dim a113一般 As Decimal = dr.Item("tb1_J0034")                                     '  〃　　　　　一般
                    Dim a115出産児入院 As Decimal = dr.Item("tb1_J0035")                                 '  〃　　　　　時点
                    Dim a116出産児入院外 As Decimal = dr.Item("tb1_J0036")                                '  〃　　　　　老人
                    Dim a117日雇 As Decimal = dr.Item("tb1_J0037")                                     '  〃　　　　　日雇
                    Dim a118整理入院 As Decimal = Refer2("JISY09F12", "J2508", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a119整理入院外 As Decimal = Refer2("JISY09F12", "J2509", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a131入院老病 As Decimal = dr.Item("tb1_J0051")                                  '診療費　老人　　①一般
                    Dim a132入院外老病 As Decimal = dr.Item("tb1_J0052")                                 '食事栄養　①同左（32行目）
                    Dim a134一般 As Decimal = dr.Item("tb1_J0054")                                     '  〃　　　　　一般
                    Dim a135出産老時入院 As Decimal = dr.Item("tb1_J0055")                               '  〃　　　　　時点
                    Dim a136出産老時入院外 As Decimal = dr.Item("tb1_J0056")                              '  〃　　　　　老人
                    Dim a137日雇 As Decimal = dr.Item("tb1_J0057")                                     '  〃　　　　　日雇
                    Dim a141老中入院 As Decimal = dr.Item("tb1_J0071")                                 '診療費　老人保健　中途
                    Dim a142老中入院外 As Decimal = dr.Item("tb1_J0072")                                '食事栄養　　　〃　　　　　中途
                    Dim a145老全入院 As Decimal = dr.Item("tb1_J0075")                                 '診療費　老人保健　全部
                    Dim a146老全入院外 As Decimal = dr.Item("tb1_J0076")                                '食事栄養　　　〃　　　　　全部
                    Dim a147整理入院 As Decimal = Refer2("JISY09F12", "J3508", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a148整理入院外 As Decimal = Refer2("JISY09F12", "J3509", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a161その他医科入院 As Decimal = dr.Item("tb1_J0091")                             '診療費　その他　　医科
                    Dim a162その他医科入院外 As Decimal = dr.Item("tb1_J0092")                             '食事栄養　　　〃　　　　　医科
                    Dim a165その他歯科入院 As Decimal = dr.Item("tb1_J0095")                              '   〃　　　　　歯科
                    Dim a166その他歯科入院外 As Decimal = dr.Item("tb1_J0096")                             '食事栄養　　　〃　　　　　歯科
                    Dim a177整理入院 As Decimal = Refer2("JISY09F12", "J4508", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a178整理入院外 As Decimal = Refer2("JISY09F12", "J4509", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim a181移送入院 As Decimal = dr.Item("tb1_J0111")                                '診療費　移送費　　一般

                    Dim a182移送入院外 As Decimal = dr.Item("tb1_J0112")                               '食事栄養　　　〃　　　　　一般
                    Dim a185移送入院二 As Decimal = dr.Item("tb1_J0115")                               '診療費　　　〃　　　　　❷
                    Dim a186移送入院外二 As Decimal = dr.Item("tb1_J0116")                              '食事栄養　　　〃　　　　　❷
                    Dim a193療養諸入院 As Decimal = dr.Item("tb1_J0131")                               '診療費　出産育児諸費　入院　出産育児一時金　　　
                    Dim a194出産児入院 As Decimal = dr.Item("tb1_J0132")                               '   〃　　　　　出産費
                    Dim a196食事標準 As Decimal = dr.Item("tb1_J0134")                                '   〃　　　　　食事標準負担額
                    Dim a197入院時食事 As Decimal = dr.Item("tb1_J0135")                               '   〃　　　　　入院時食事療養費
                    Dim a198一部負担 As Decimal = dr.Item("tb1_J0136")                                '   〃　　　　　一部負担相当額　還付額

                    Dim a201出産診療医科 As Decimal = dr.Item("tb1_J0141")                              '診療費　出産育児諸費　出産費　　出産育児一時金
                    Dim a202出産診療歯科外 As Decimal = dr.Item("tb1_J0142")                             '   〃　　　　　葬祭費　　出産費
                    Dim a205出産食療医科 As Decimal = dr.Item("tb1_J0145")                              '   〃　　　　　葬祭費　　入院時食事療養費
                    Dim a206出産食療医科外 As Decimal = dr.Item("tb1_J0146")                             '   〃　　　　　葬祭費　　一部負担相当額　還付額
                    Dim a207給付額 As Decimal = dr.Item("tb1_J0147")                                  '   〃　　　　　葬祭費　　　〃　　　　　給付額
                    Dim a211訪問入医科 As Decimal = dr.Item("tb1_J0161")                                '訪問看護療養費　　　入院

                    Dim a212訪問入外科 As Decimal = dr.Item("tb1_J0162")                                '   〃　　　　　　　　　外来
                    Dim a215訪問食事入院 As Decimal = dr.Item("tb1_J0165")                               '   〃　　　　　　　　　入院
                    Dim a216訪問食事外来 As Decimal = dr.Item("tb1_J0166")                               '   〃　　　　　　　　　外来
                    Dim a221訪問調剤医科入院 As Decimal = dr.Item("tb1_J0171")                             '訪問調剤　診療費　医科診療
                    Dim a222訪問調剤医科外入院 As Decimal = dr.Item("tb1_J0172")                            '   〃　　　　　　　　歯科診療

                    Dim a225訪問調剤医療入院 As Decimal = dr.Item("tb1_J0175")                             '訪問調剤　食事療養費　医科診療
                    Dim a226訪問調剤歯科入院外 As Decimal = dr.Item("tb1_J0176")                            '   〃　　　　　　　　歯科診療
                    Dim a227訪問調剤計 As Decimal = dr.Item("tb1_J0177")                                 '   〃　　　　　　　　　計
                    ' The rate comes from the 基礎率 row for this year whose 区分コード is 13, rounded to
                    ' 8 decimals with ROUND_OFF. It is stored in J0001 and feeds the a164見込額 and
                    ' a168見込額 estimates.
                    Dim a255定率 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & R年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)                                               '定率　率

                    ' Each 入力フラグ controls one group. When the flag is 0, the estimate is
                    ' recalculated from the amounts above; otherwise the value already stored in
                    ' the target column is read back and written again unchanged. For example,
                    ' flag 01 = 0 with J0011 = 5000 and J0015 = 300 gives J0018 = 4700.
                    Dim a111見込額 As Decimal = If(dr.Item("tb1_入力フラグ01") = 0, a101入院医 - a104入院食, dr.Item("tb1_J0018"))
                    ' The outpatient estimate adds J0017 to J0012 rather than subtracting it.
                    Dim a112見込額 As Decimal = If(dr.Item("tb1_入力フラグ01") = 0, a102入院外医 + a106調剤食, dr.Item("tb1_J0019"))

                    Dim a121見込額 As Decimal = If(dr.Item("tb1_入力フラグ02") = 0, a111入院病 - a115出産児入院, dr.Item("tb1_J0038"))
                    ' This takes 7/10 of a121見込額, rounds it to 0 decimals with ROUND_DOWN, then
                    ' subtracts J0034 and adds J0037. For a121見込額 = 1005 the product is 703.5
                    ' before rounding. It depends on a121見込額, so it must stay after that line.
                    Dim a122見込額 As Decimal = If(dr.Item("tb1_入力フラグ02") = 0, _common.Round(a121見込額 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - a113一般 + a117日雇, dr.Item("tb1_J0039"))

                    Dim a131見込額 As Decimal = If(dr.Item("tb1_入力フラグ03") = 0, a131入院老病 - a135出産老時入院, dr.Item("tb1_J0058"))
                    ' The same 7/10 rule as a122見込額, applied to the 老人 group under flag 03.
                    Dim a132見込額 As Decimal = If(dr.Item("tb1_入力フラグ03") = 0, _common.Round(a131見込額 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - a134一般 + a137日雇, dr.Item("tb1_J0059"))

                    ' These are the first-block totals. The inpatient side adds the three first
                    ' estimates and the JISY09F12 08 values; the outpatient side adds the matching
                    ' second estimates and the 09 values. They are stored in J0061 and J0062 and
                    ' also flow into b21見込額 and b22見込額.
                    Dim a1見込額 As Decimal = a111見込額 + a107整理入院 + a121見込額 + a118整理入院 + a131見込額
                    Dim a2見込額 As Decimal = a112見込額 + a108整理入院外 + a122見込額 + a119整理入院外 + a132見込額

                    ' Flags 04 to 06 follow a simpler pattern: the first estimate is a difference
                    ' of two amounts, and the second is a single stored amount, with no 7/10
                    ' factor.
                    Dim a151見込額 As Decimal = If(dr.Item("tb1_入力フラグ04") = 0, a141老中入院 - a145老全入院, dr.Item("tb1_J0078"))
                    ' Under flag 04 the second estimate is J0072 itself, e.g. 250 stays 250.
                    Dim a152見込額 As Decimal = If(dr.Item("tb1_入力フラグ04") = 0, a142老中入院外, dr.Item("tb1_J0079"))

                    Dim a153見込額 As Decimal = If(dr.Item("tb1_入力フラグ05") = 0, a161その他医科入院 - a165その他歯科入院, dr.Item("tb1_J0098"))
                    Dim a154見込額 As Decimal = If(dr.Item("tb1_入力フラグ05") = 0, a162その他医科入院外, dr.Item("tb1_J0099"))

                    Dim a155見込額 As Decimal = If(dr.Item("tb1_入力フラグ06") = 0, a181移送入院 - a185移送入院二, dr.Item("tb1_J0118"))
                    Dim a156見込額 As Decimal = If(dr.Item("tb1_入力フラグ06") = 0, a182移送入院外, dr.Item("tb1_J0119"))

                    ' These are the second-block totals, built like a1見込額 and a2見込額 but from the
                    ' a151 to a156 estimates and the J35xx and J45xx values. They are written to
                    ' J0121 and J0122.
                    Dim a1入院見込 As Decimal = a151見込額 + a147整理入院 + a153見込額 + a177整理入院 + a155見込額
                    Dim a2外来見込 As Decimal = a152見込額 + a148整理入院外 + a154見込額 + a178整理入院外 + a156見込額

                    Dim a163見込額 As Decimal = If(dr.Item("tb1_入力フラグ07") = 0, a193療養諸入院 - a197入院時食事, dr.Item("tb1_J0138"))

                    ' Two separately rounded parts are combined here: 7/10 of a163見込額, minus
                    ' J0134, plus a163見込額 times the rate. With a163見込額 = 1000, rate 0.1 and J0134
                    ' = 50, the result is 700 - 50 + 100 = 750.
                    Dim a164見込額 As Decimal = If(dr.Item("tb1_入力フラグ07") = 0, _common.Round(a163見込額 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - a196食事標準 + _common.Round(a163見込額 * a255定率, 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_J0139"))

                    Dim a165見込額 As Decimal = If(dr.Item("tb1_入力フラグ08") = 0, a201出産診療医科 - a205出産食療医科, dr.Item("tb1_J0148"))
                    ' Flag 08's second estimate is a sum, J0142 + J0147, not a difference.
                    Dim a166見込額 As Decimal = If(dr.Item("tb1_入力フラグ08") = 0, a202出産診療歯科外 + a207給付額, dr.Item("tb1_J0149"))

                    ' These are the third-block totals, from flags 07 and 08 only; no JISY09F12
                    ' values are added here.
                    Dim a1計 As Decimal = a163見込額 + a165見込額
                    Dim a2計 As Decimal = a164見込額 + a166見込額

                    Dim a167見込額 As Decimal = If(dr.Item("tb1_入力フラグ09") = 0, a211訪問入医科 - a215訪問食事入院, dr.Item("tb1_J0168"))

                    ' Here the rate is added to 0.7 before a single rounding, unlike a164見込額,
                    ' which rounds its two parts separately. With a167見込額 = 1000 and rate 0.1 the
                    ' result is 800.
                    Dim a168見込額 As Decimal = If(dr.Item("tb1_入力フラグ09") = 0, _common.Round(a167見込額 * (0.7 + a255定率), 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_J0169"))

                    Dim a171見込額 As Decimal = If(dr.Item("tb1_入力フラグ10") = 0, a221訪問調剤医科入院 - a225訪問調剤医療入院, dr.Item("tb1_J0178"))
                    ' As with flag 08, the second estimate under flag 10 is a sum, J0172 + J0177.
                    Dim a172見込額 As Decimal = If(dr.Item("tb1_入力フラグ10") = 0, a222訪問調剤医科外入院 + a227訪問調剤計, dr.Item("tb1_J0179"))

                    ' These are the fourth-block totals, from flags 09 and 10, stored in J0181 and
                    ' J0182.
                    Dim a3見込額 As Decimal = a167見込額 + a171見込額
                    Dim a4見込額 As Decimal = a168見込額 + a172見込額

                    ' These are the grand totals of the four blocks. J0191 receives the first-side
                    ' sum, J0192 the second-side sum, and J0193 their ratio.
                    Dim b21見込額 As Decimal = a1見込額 + a1入院見込 + a1計 + a3見込額
                    Dim b22見込額 As Decimal = a2見込額 + a2外来見込 + a2計 + a4見込額

                    ' Only derived and copied columns appear in this SET list. The input columns
                    ' read above are not listed, so this statement leaves them as they were.
                    strUpdata = "UPDATE JISY091 SET "
                    strUpdata = strUpdata & " J0001 =  " & a255定率
                    ' This difference column subtracts the group's other three amounts from the
                    ' first one and is recomputed whatever the flags say. For example, 5000 - 1200
                    ' - 300 - 100 = 3400. The later difference columns (J0033, J0053, J0073 and so
                    ' on) follow the same rule.
                    strUpdata = strUpdata & ",J0013 =  " & (a101入院医 - a102入院外医 - a104入院食 - a105入院外食)
                    strUpdata = strUpdata & ",J0018 =  " & a111見込額
                    strUpdata = strUpdata & ",J0019 =  " & a112見込額
                    ' J0021 to J0027 are copied straight from JISY09F12. The fourth one, J0024,
                    ' takes J1311, while the others take J1501 to J1506 in order.
                    strUpdata = strUpdata & ",J0021 =  " & Refer2("JISY09F12", "J1501", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0022 =  " & Refer2("JISY09F12", "J1502", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0023 =  " & Refer2("JISY09F12", "J1503", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0024 =  " & Refer2("JISY09F12", "J1311", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0025 =  " & Refer2("JISY09F12", "J1504", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0026 =  " & Refer2("JISY09F12", "J1505", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0027 =  " & Refer2("JISY09F12", "J1506", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0028 =  " & a107整理入院
                    strUpdata = strUpdata & ",J0029 =  " & a108整理入院外
                    strUpdata = strUpdata & ",J0033 =  " & (a111入院病 - a112入院外病 - a115出産児入院 - a116出産児入院外)
                    strUpdata = strUpdata & ",J0038 =  " & a121見込額
                    strUpdata = strUpdata & ",J0039 =  " & a122見込額
                    ' This is the same copy pattern for the J25xx columns, again with the fourth
                    ' one, J0044, taken from J2311.
                    strUpdata = strUpdata & ",J0041 =  " & Refer2("JISY09F12", "J2501", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0042 =  " & Refer2("JISY09F12", "J2502", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0043 =  " & Refer2("JISY09F12", "J2503", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0044 =  " & Refer2("JISY09F12", "J2311", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0045 =  " & Refer2("JISY09F12", "J2504", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0046 =  " & Refer2("JISY09F12", "J2505", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0047 =  " & Refer2("JISY09F12", "J2506", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0048 =  " & a118整理入院
                    strUpdata = strUpdata & ",J0049 =  " & a119整理入院外
                    strUpdata = strUpdata & ",J0053 =  " & (a131入院老病 - a132入院外老病 - a135出産老時入院 - a136出産老時入院外)
                    strUpdata = strUpdata & ",J0058 =  " & a131見込額
                    strUpdata = strUpdata & ",J0059 =  " & a132見込額
                    strUpdata = strUpdata & ",J0061 =  " & a1見込額
                    strUpdata = strUpdata & ",J0062 =  " & a2見込額
                    strUpdata = strUpdata & ",J0073 =  " & (a141老中入院 - a142老中入院外 - a145老全入院 - a146老全入院外)
                    strUpdata = strUpdata & ",J0078 =  " & a151見込額
                    strUpdata = strUpdata & ",J0079 =  " & a152見込額
                    ' J0081 to J0086 take J3501 to J3505 in plain order.
                    strUpdata = strUpdata & ",J0081 =  " & Refer2("JISY09F12", "J3501", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0082 =  " & Refer2("JISY09F12", "J3502", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0083 =  " & Refer2("JISY09F12", "J3503", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0085 =  " & Refer2("JISY09F12", "J3504", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0086 =  " & Refer2("JISY09F12", "J3505", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0088 =  " & a147整理入院
                    strUpdata = strUpdata & ",J0089 =  " & a148整理入院外
                    strUpdata = strUpdata & ",J0093 =  " & (a161その他医科入院 - a162その他医科入院外 - a165その他歯科入院 - a166その他歯科入院外)
                    strUpdata = strUpdata & ",J0098 =  " & a153見込額
                    strUpdata = strUpdata & ",J0099 =  " & a154見込額
                    ' J0101 to J0106 take J4501 to J4505 in plain order.
                    strUpdata = strUpdata & ",J0101 =  " & Refer2("JISY09F12", "J4501", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0102 =  " & Refer2("JISY09F12", "J4502", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0103 =  " & Refer2("JISY09F12", "J4503", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0105 =  " & Refer2("JISY09F12", "J4504", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0106 =  " & Refer2("JISY09F12", "J4505", "NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    strUpdata = strUpdata & ",J0108 =  " & a177整理入院
                    strUpdata = strUpdata & ",J0109 =  " & a178整理入院外
                    strUpdata = strUpdata & ",J0113 =  " & (a181移送入院 - a182移送入院外 - a185移送入院二 - a186移送入院外二)
                    strUpdata = strUpdata & ",J0118 =  " & a155見込額
                    strUpdata = strUpdata & ",J0119 =  " & a156見込額
                    strUpdata = strUpdata & ",J0121 =  " & a1入院見込
                    strUpdata = strUpdata & ",J0122 =  " & a2外来見込
                    strUpdata = strUpdata & ",J0133 =  " & (a193療養諸入院 - a194出産児入院 - a197入院時食事 - a198一部負担)
                    strUpdata = strUpdata & ",J0138 =  " & a163見込額
                    strUpdata = strUpdata & ",J0139 =  " & a164見込額
                    strUpdata = strUpdata & ",J0143 =  " & (a201出産診療医科 - a202出産診療歯科外 - a205出産食療医科 - a206出産食療医科外)
                    strUpdata = strUpdata & ",J0148 =  " & a165見込額
                    strUpdata = strUpdata & ",J0149 =  " & a166見込額
                    strUpdata = strUpdata & ",J0151 =  " & a1計
                    strUpdata = strUpdata & ",J0152 =  " & a2計
                    strUpdata = strUpdata & ",J0163 =  " & (a211訪問入医科 - a212訪問入外科 - a215訪問食事入院 - a216訪問食事外来)
                    strUpdata = strUpdata & ",J0168 =  " & a167見込額
                    strUpdata = strUpdata & ",J0169 =  " & a168見込額
                    strUpdata = strUpdata & ",J0173 =  " & (a221訪問調剤医科入院 - a222訪問調剤医科外入院 - a225訪問調剤医療入院 - a226訪問調剤歯科入院外)
                    strUpdata = strUpdata & ",J0178 =  " & a171見込額
                    strUpdata = strUpdata & ",J0179 =  " & a172見込額
                    strUpdata = strUpdata & ",J0181 =  " & a3見込額
                    strUpdata = strUpdata & ",J0182 =  " & a4見込額
                    strUpdata = strUpdata & ",J0191 =  " & b21見込額
                    strUpdata = strUpdata & ",J0192 =  " & b22見込額
                    ' The ratio falls back to 0 when b21見込額 is 0, which avoids a division by zero.
                    ' Otherwise, for example, 700 / 1000 gives 0.7, rounded to 8 decimals with
                    ' ROUND_OFF.
                    strUpdata = strUpdata & ",J0193 =  " & If(b21見込額 = 0, 0, _common.Round(b22見込額 / b21見込額, 8, enmRoundType.ROUND_OFF))
                    ' The filter uses the PKSEQ of the row just read, so the new values land on
                    ' that row and not on others sharing its year, prefecture or insurer.
                    strUpdata += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    ' Each row is written before the next Read. If a later row fails, the UPDATEs
                    ' already issued for earlier rows have been sent.
                    _database.ExecuteSql(strUpdata)
                Loop
            End If

            ' This is reached only after every selected row has had its UPDATE executed.
            J0801更 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. Callers can therefore tell which routine failed, and the exception
            ' still propagates rather than being swallowed.
            Throw New Exception("J0801更 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself threw, which is why it is checked before
            ' Dispose.
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
