' Recomputes the derived amount columns of the JISY08K7 rows whose KBN is '7224' for the year,
' prefecture and insurer scope held by the class, and writes them back one row at a time. A single
' SELECT streams the matching rows through an ODBC reader. For each row the code reads its input
' amounts, takes the section B and C2 figures from JISY08KF722 and a base rate from 基礎率 through
' Refer2, builds subtotals, group totals and a grand total, and sends one UPDATE keyed by PKSEQ
' through _database.ExecuteSql. No column the UPDATE writes is among the columns it reads, so a
' second call with unchanged sources writes the same values again. The function returns True when
' the loop ends, and otherwise rethrows the failure wrapped with its own name; the reader is
' closed in both cases.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the insurer scope of the WHERE clause. With 0, only rows whose HCD equals
    ''' InsurerNumber are kept. With 1, rows are kept for every insurer whose SEL in 保険者マスタ is 1 for
    ''' the same TCD and HCD. Any other value matches neither branch, so no rows are read, nothing
    ''' is updated, and the function still returns True.
    ''' </summary>
    Public Function J070224更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can dispose the reader whether the
        ' loop ends normally or throws.
        Dim drJ As Odbc.OdbcDataReader = Nothing
        ' The False preset is never returned to a caller. The end of the Try sets True, and the
        ' Catch always rethrows, so a caller sees either True or an exception.
        J070224更 = False

        ' The query is assembled by string concatenation. Every column is aliased with a tb1_
        ' prefix, and the loop reads each value by that alias (drJ("tb1_J0011") and so on), so
        ' renaming an alias here means changing the matching read below.
        Dim strSQL As String
        strSQL = "select "
        ' PKSEQ is the key that the per-row UPDATE uses to write the recomputed values back to the
        ' same record it came from.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"                'PKSEQ
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"                'JVN_NENDO
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"                    'JVN_TUKI
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"                    'JVN_TCD
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"                    'JVN_HCD
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"                    'JVN_DIV
        strSQL = strSQL & ",tb1.KBN as tb1_KBN"                    '区分
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"                'CHKKEY
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"                '一般[特別_一般]　率
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"                '一般[特別_一般]　Ａ　調定額_当初
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"                '一般[特別_一般]　Ａ　決定額_当初
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"                '一般[特別_一般]　Ａ　調定額_中間
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"                '一般[特別_一般]　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"                '一般[特別_一般]　Ａ　調定額_本算定減額
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"                '一般[特別_一般]　Ａ　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"                '一般[特別_一般]　Ａ　調定額_小計
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"                '一般[特別_一般]　Ａ　決定額_小計
        strSQL = strSQL & ",tb1.J0021 as tb1_J0021"                '一般[特別_一般]　Ｂ　調定額_当初
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022"                '一般[特別_一般]　Ｂ　決定額_当初
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023"                '一般[特別_一般]　Ｂ　調定額_中間
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025"                '一般[特別_一般]　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026"                '一般[特別_一般]　Ｂ　調定額_本算定減額
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027"                '一般[特別_一般]　Ｂ　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028"                '一般[特別_一般]　Ｂ　調定額_小計
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029"                '一般[特別_一般]　Ｂ　決定額_小計
        strSQL = strSQL & ",tb1.J0031 as tb1_J0031"                '一般[特別_一般]　Ｃ１　調定額_当初
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032"                '一般[特別_一般]　Ｃ１　決定額_当初
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"                '一般[特別_一般]　Ｃ１　調定額_中間
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035"                '一般[特別_一般]　Ｃ１　決定額_中間
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036"                '一般[特別_一般]　Ｃ１　決定額_中間
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037"                '一般[特別_一般]　Ｃ１　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038"                '一般[特別_一般]　Ｃ１　調定額_小計
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039"                '一般[特別_一般]　Ｃ１　決定額_小計
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"                '一般[特別_一般]　Ｃ２　調定額_当初
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"                '一般[特別_一般]　Ｃ２　決定額_当初
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043"                '一般[特別_一般]　Ｃ２　調定額_中間
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"                '一般[特別_一般]　Ｃ２　決定額_中間
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046"                '一般[特別_一般]　Ｃ２　決定額_中間
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047"                '一般[特別_一般]　Ｃ２　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048"                '一般[特別_一般]　Ｃ２　調定額_小計
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049"                '一般[特別_一般]　Ｃ２　決定額_小計
        strSQL = strSQL & ",tb1.J0051 as tb1_J0051"                '長期[特別_一般]　高額　調定額_当初
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052"                '長期[特別_一般]　高額　決定額_当初
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"                '長期[特別_一般]　高額　調定額_中間
        strSQL = strSQL & ",tb1.J0055 as tb1_J0055"                '長期[特別_一般]　高額　決定額_中間
        strSQL = strSQL & ",tb1.J0056 as tb1_J0056"                '長期[特別_一般]　高額　決定額_中間
        strSQL = strSQL & ",tb1.J0057 as tb1_J0057"                '長期[特別_一般]　高額　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0058 as tb1_J0058"                '長期[特別_一般]　高額　調定額_小計
        strSQL = strSQL & ",tb1.J0059 as tb1_J0059"                '長期[特別_一般]　高額　決定額_小計
        strSQL = strSQL & ",tb1.J0061 as tb1_J0061"                '長期[特別_一般]　計　調定額_当初
        strSQL = strSQL & ",tb1.J0062 as tb1_J0062"                '長期[特別_一般]　計　決定額_当初
        strSQL = strSQL & ",tb1.J0063 as tb1_J0063"                '長期[特別_一般]　計　調定額_中間
        strSQL = strSQL & ",tb1.J0071 as tb1_J0071"                '後期[特別_一般]　Ａ　調定額_当初
        strSQL = strSQL & ",tb1.J0072 as tb1_J0072"                '後期[特別_一般]　Ａ　決定額_当初
        strSQL = strSQL & ",tb1.J0073 as tb1_J0073"                '後期[特別_一般]　Ａ　調定額_中間
        strSQL = strSQL & ",tb1.J0075 as tb1_J0075"                '後期[特別_一般]　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0076 as tb1_J0076"                '後期[特別_一般]　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0078 as tb1_J0078"                '後期[特別_一般]　Ａ　調定額_小計
        strSQL = strSQL & ",tb1.J0079 as tb1_J0079"                '後期[特別_一般]　Ａ　決定額_小計
        strSQL = strSQL & ",tb1.J0081 as tb1_J0081"                '後期[特別_一般]　Ｂ　調定額_当初
        strSQL = strSQL & ",tb1.J0082 as tb1_J0082"                '後期[特別_一般]　Ｂ　決定額_当初
        strSQL = strSQL & ",tb1.J0083 as tb1_J0083"                '後期[特別_一般]　Ｂ　調定額_中間
        strSQL = strSQL & ",tb1.J0085 as tb1_J0085"                '後期[特別_一般]　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0086 as tb1_J0086"                '後期[特別_一般]　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0088 as tb1_J0088"                '後期[特別_一般]　Ｂ　調定額_小計
        strSQL = strSQL & ",tb1.J0089 as tb1_J0089"                '後期[特別_一般]　Ｂ　決定額_小計
        strSQL = strSQL & ",tb1.J0091 as tb1_J0091"                '退職[特別_一般]　Ａ　調定額_当初
        strSQL = strSQL & ",tb1.J0092 as tb1_J0092"                '退職[特別_一般]　Ａ　決定額_当初
        strSQL = strSQL & ",tb1.J0093 as tb1_J0093"                '退職[特別_一般]　Ａ　調定額_中間
        strSQL = strSQL & ",tb1.J0095 as tb1_J0095"                '退職[特別_一般]　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0096 as tb1_J0096"                '退職[特別_一般]　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0098 as tb1_J0098"                '退職[特別_一般]　Ａ　調定額_小計
        strSQL = strSQL & ",tb1.J0099 as tb1_J0099"                '退職[特別_一般]　Ａ　決定額_小計
        strSQL = strSQL & ",tb1.J0101 as tb1_J0101"                '退職[特別_一般]　Ｂ　調定額_当初
        strSQL = strSQL & ",tb1.J0102 as tb1_J0102"                '退職[特別_一般]　Ｂ　決定額_当初
        strSQL = strSQL & ",tb1.J0103 as tb1_J0103"                '退職[特別_一般]　Ｂ　調定額_中間
        strSQL = strSQL & ",tb1.J0105 as tb1_J0105"                '退職[特別_一般]　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0106 as tb1_J0106"                '退職[特別_一般]　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0108 as tb1_J0108"                '退職[特別_一般]　Ｂ　調定額_小計
        strSQL = strSQL & ",tb1.J0109 as tb1_J0109"                '退職[特別_一般]　Ｂ　決定額_小計
        strSQL = strSQL & ",tb1.J0111 as tb1_J0111"                '退職[特別_一般]　３　調定額_当初
        strSQL = strSQL & ",tb1.J0112 as tb1_J0112"                '退職[特別_一般]　３　決定額_当初
        strSQL = strSQL & ",tb1.J0113 as tb1_J0113"                '退職[特別_一般]　３　調定額_中間
        strSQL = strSQL & ",tb1.J0115 as tb1_J0115"                '退職[特別_一般]　３　決定額_中間
        strSQL = strSQL & ",tb1.J0116 as tb1_J0116"                '退職[特別_一般]　３　決定額_中間
        strSQL = strSQL & ",tb1.J0118 as tb1_J0118"                '退職[特別_一般]　３　調定額_小計
        strSQL = strSQL & ",tb1.J0119 as tb1_J0119"                '退職[特別_一般]　３　決定額_小計
        strSQL = strSQL & ",tb1.J0121 as tb1_J0121"                '退職[特別_一般]　計　調定額_当初
        strSQL = strSQL & ",tb1.J0122 as tb1_J0122"                '退職[特別_一般]　計　決定額_当初
        strSQL = strSQL & ",tb1.J0123 as tb1_J0123"                '退職[特別_一般]　計　調定額_中間
        strSQL = strSQL & ",tb1.J0131 as tb1_J0131"                '総合計　Ａ　調定額_当初
        strSQL = strSQL & ",tb1.J0132 as tb1_J0132"                '総合計　Ａ　決定額_当初
        strSQL = strSQL & ",tb1.J0133 as tb1_J0133"                '総合計　Ａ　調定額_中間
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135"                '総合計　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136"                '総合計　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137"                '総合計　Ａ　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138"                '総合計　Ａ　調定額_小計
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139"                '総合計　Ａ　決定額_小計
        strSQL = strSQL & ",tb1.J0141 as tb1_J0141"                '総合計　Ｂ　調定額_当初
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142"                '総合計　Ｂ　決定額_当初
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143"                '総合計　Ｂ　調定額_中間
        strSQL = strSQL & ",tb1.J0145 as tb1_J0145"                '総合計　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0146 as tb1_J0146"                '総合計　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0147 as tb1_J0147"                '総合計　Ｂ　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0148 as tb1_J0148"                '総合計　Ｂ　調定額_小計
        strSQL = strSQL & ",tb1.J0149 as tb1_J0149"                '総合計　Ｂ　決定額_小計
        strSQL = strSQL & ",tb1.J0151 as tb1_J0151"                '総合計　合計　調定額_当初
        strSQL = strSQL & ",tb1.J0152 as tb1_J0152"                '総合計　合計　決定額_当初
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"                '(再掲)退職被保険者等　Ａ　調定額_当初
        strSQL = strSQL & ",tb1.J0162 as tb1_J0162"                '(再掲)退職被保険者等　Ａ　決定額_当初
        strSQL = strSQL & ",tb1.J0163 as tb1_J0163"                '(再掲)退職被保険者等　Ａ　調定額_中間
        strSQL = strSQL & ",tb1.J0165 as tb1_J0165"                '(再掲)退職被保険者等　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0166 as tb1_J0166"                '(再掲)退職被保険者等　Ａ　決定額_中間
        strSQL = strSQL & ",tb1.J0167 as tb1_J0167"                '(再掲)退職被保険者等　Ａ　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0168 as tb1_J0168"                '(再掲)退職被保険者等　Ａ　調定額_小計
        strSQL = strSQL & ",tb1.J0169 as tb1_J0169"                '(再掲)退職被保険者等　Ａ　決定額_小計
        strSQL = strSQL & ",tb1.J0171 as tb1_J0171"                '(再掲)退職被保険者等　Ｂ　調定額_当初
        strSQL = strSQL & ",tb1.J0172 as tb1_J0172"                '(再掲)退職被保険者等　Ｂ　決定額_当初
        strSQL = strSQL & ",tb1.J0173 as tb1_J0173"                '(再掲)退職被保険者等　Ｂ　調定額_中間
        strSQL = strSQL & ",tb1.J0175 as tb1_J0175"                '(再掲)退職被保険者等　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0176 as tb1_J0176"                '(再掲)退職被保険者等　Ｂ　決定額_中間
        strSQL = strSQL & ",tb1.J0177 as tb1_J0177"                '(再掲)退職被保険者等　Ｂ　決定額_本算定減額
        strSQL = strSQL & ",tb1.J0178 as tb1_J0178"                '(再掲)退職被保険者等　Ｂ　調定額_小計
        strSQL = strSQL & ",tb1.J0179 as tb1_J0179"                '(再掲)退職被保険者等　Ｂ　決定額_小計
        strSQL = strSQL & ",tb1.J0181 as tb1_J0181"                '(再掲)退職被保険者等　計　調定額
        strSQL = strSQL & ",tb1.J0182 as tb1_J0182"                '(再掲)退職被保険者等　計　決定額
        strSQL = strSQL & ",tb1.J0191 as tb1_J0191"                '(再掲)調定額_当初_LOGIC
        strSQL = strSQL & ",tb1.J0192 as tb1_J0192"                '(再掲)決定額_当初_LOGIC
        strSQL = strSQL & ",tb1.J0193 as tb1_J0193"                '(再掲)率_LOGIC
        ' The WHERE clause added after the FROM compares NENDO as a quoted string with FiscalYear
        ' and TCD with PrefectureNumber. It applies the gikbn1 insurer scope, keeps HCD within 300
        ' to 887 inclusive (BETWEEN includes both ends), and fixes KBN at '7224'. For example,
        ' with gikbn1 = 0 and InsurerNumber = 900, the range test removes the insurer's rows even
        ' though the HCD matches.
        strSQL = strSQL & " from JISY08K7 as tb1"

        '条件
        strSQL = strSQL & " " & " where " & _
                    "tb1.NENDO = " & " '" & FiscalYear & "' " & _
                    " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & _
                    " and " & " " & _
                               "(" & _
                                "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & _
                                                    " and " & "  " & gikbn1.ToString & " = 0" & ") " & _
                                "or " & _
                                "( " & "(select SEL from 保険者マスタ where " & _
                                            " TCD = tb1.TCD " & _
                                            " and " & " " & _
                                            "HCD = tb1.HCD" & ") " & " = 1 " & _
                                            " and " & "  " & _
                                 gikbn1.ToString & "= 1" & ")" & _
                               ") " & _
                                                    " and " & " " & _
                  "tb1.HCD between 300 and 887 " & _
                    " and " & " " & _
                    "tb1.KBN = " & "'7224' "

        ' Everything from the SELECT through the last UPDATE runs inside this Try, so any database
        ' or conversion error on any row ends the loop and goes to the Catch.
        Try
            '存在
            Dim strUpd As String
            ' ExecuteSql2 returns an open reader. The reader stays open for the whole loop while
            ' each row's UPDATE and the Refer2 lookups run.
            drJ = _database.ExecuteSql2(strSQL)
            ' An empty result skips the loop, and the function still returns True without writing
            ' anything.
            If drJ.HasRows = True Then
                'レコードあり
                Do Until drJ.Read <> True
                    ' NENDO is read into a Date and later concatenated back into text inside the
                    ' 基礎率 condition. The JISY08KF722 lookups instead use drJ("tb1_NENDO")
                    ' directly.
                    Dim w_J_AkNENDO As Date                 'NENDO
                    w_J_AkNENDO = drJ("tb1_NENDO")          '年度
                    ' The WHERE filter gives KBN the value '7224'. It is reused as the KBN
                    ' condition of every JISY08KF722 lookup, so those lookups match the same 区分 as
                    ' the source row.
                    Dim w_J_AkKBN As String
                    w_J_AkKBN = drJ("tb1_KBN")              '区分
                    ' The 一般Ａ inputs follow the column comments in the SELECT. MA and MB are the
                    ' 当初 調定 and 決定 amounts (J0011, J0012), MD and ME are the two 中間 columns
                    ' (J0015, J0016), and MF is J0017, the 本算定減額 amount.
                    Dim w_JA_MA As Decimal                  'a
                    w_JA_MA = drJ("tb1_J0011")
                    Dim w_JA_MB As Decimal                  'b
                    w_JA_MB = drJ("tb1_J0012")
                    Dim w_JA_MD As Decimal                  'c_当初_中間
                    w_JA_MD = drJ("tb1_J0015")
                    Dim w_JA_ME As Decimal                  'c_当初_中間
                    w_JA_ME = drJ("tb1_J0016")
                    Dim w_JA_MF As Decimal                  'c_当初_中間
                    w_JA_MF = drJ("tb1_J0017")
                    '---Ｂ 小計
                    Dim w_RITU As Decimal                   '一般Ｂ 調定額_小計
                    ' The 一般Ｂ subtotal is not taken from the row. Refer2 fetches column J1508 from
                    ' JISY08KF722 for the same NENDO, TCD, HCD and KBN. The value is written to
                    ' J0028 and added into the 一般・長期 調定 total w_JK_GK1.
                    w_RITU = Refer2("JISY08KF722", "J1508", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")

                    Dim w_RITU2 As Decimal                  '一般Ｂ 決定額_小計
                    ' J1509 is the 決定 counterpart of the lookup above. It is written to J0029 and
                    ' added into w_JK_GK2.
                    w_RITU2 = Refer2("JISY08KF722", "J1509", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' The Ｃ１ inputs are J0031 (調定 当初), J0032 (決定 当初), J0035 and J0036 (中間) and
                    ' J0037 (本算定減額). J0037 is added after the 9/10 rounding in w_JC_SK2.
                    Dim w_JC_MC As Decimal                  'c1
                    w_JC_MC = drJ("tb1_J0031")
                    Dim w_JC_MD As Decimal                  'c1_当初
                    w_JC_MD = drJ("tb1_J0032")
                    Dim w_JC_MG As Decimal                  'c1_中間
                    w_JC_MG = drJ("tb1_J0035")
                    Dim w_JC_MH As Decimal                  'c1_中間
                    w_JC_MH = drJ("tb1_J0036")
                    Dim w_JC_MI As Decimal                  'c1_本算定減額
                    w_JC_MI = drJ("tb1_J0037")
                    Dim w_JC_MJ As Decimal                  'c2
                    ' The Ｃ２ subtotals come from JISY08KF722 like 一般Ｂ: J2508 for 調定 and J2509 for
                    ' 決定. They are written to J0048 and J0049 and added into the 一般・長期 totals.
                    w_JC_MJ = Refer2("JISY08KF722", "J2508", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    Dim w_JC_MK As Decimal                  'c2
                    w_JC_MK = Refer2("JISY08KF722", "J2509", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' The 長期 高額 inputs mirror Ｃ１. J0051 and J0052 are the 当初 pair, J0055 and J0056
                    ' the 中間 pair, and J0057 the 本算定減額 that is added to the rounded 決定 subtotal.
                    Dim w_JD_ME As Decimal                  'd_当初
                    w_JD_ME = drJ("tb1_J0051")
                    Dim w_JD_MF As Decimal                  'd_当初
                    w_JD_MF = drJ("tb1_J0052")
                    Dim w_JD_MI As Decimal                  'd_中間
                    w_JD_MI = drJ("tb1_J0055")
                    Dim w_JD_MJ As Decimal                  'd_中間
                    w_JD_MJ = drJ("tb1_J0056")
                    Dim w_JD_MK As Decimal                  'd_中間_本算定減額
                    w_JD_MK = drJ("tb1_J0057")
                    ' The 後期Ａ inputs have no 本算定減額 column, so its 決定 subtotal below is simply
                    ' J0072.
                    Dim w_JE_MB As Decimal                  '後期Ａ
                    w_JE_MB = drJ("tb1_J0071")
                    Dim w_JE_MC As Decimal                  '後期Ａ
                    w_JE_MC = drJ("tb1_J0072")
                    Dim w_JE_ME As Decimal                  '後期Ａ_中間
                    w_JE_ME = drJ("tb1_J0075")
                    Dim w_JE_MF As Decimal                  '後期Ａ_中間
                    w_JE_MF = drJ("tb1_J0076")
                    Dim w_JF_MB As Decimal                  '後期Ｂ
                    ' The 後期Ｂ subtotals come from JISY08KF722 columns J3508 and J3509. They go to
                    ' J0088 and J0089 and into the 後期・退職 totals.
                    w_JF_MB = Refer2("JISY08KF722", "J3508", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    Dim w_JF_MC As Decimal                  '後期Ｂ
                    w_JF_MC = Refer2("JISY08KF722", "J3509", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' The 退職Ａ inputs follow the same four-column pattern as 後期Ａ (当初 pair J0091 and
                    ' J0092, 中間 pair J0095 and J0096).
                    Dim w_JG_MB As Decimal                  '退職Ａ
                    w_JG_MB = drJ("tb1_J0091")
                    Dim w_JG_MC As Decimal                  '退職Ａ
                    w_JG_MC = drJ("tb1_J0092")
                    Dim w_JG_ME As Decimal                  '退職Ａ_中間
                    w_JG_ME = drJ("tb1_J0095")
                    Dim w_JG_MF As Decimal                  '退職Ａ_中間
                    w_JG_MF = drJ("tb1_J0096")
                    Dim w_JH_MB As Decimal                  '退職Ｂ
                    ' The 退職Ｂ subtotals come from JISY08KF722 columns J4508 and J4509. They go to
                    ' J0108 and J0109 and into the 後期・退職 totals.
                    w_JH_MB = Refer2("JISY08KF722", "J4508", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    Dim w_JH_MC As Decimal                  '退職Ｂ
                    w_JH_MC = Refer2("JISY08KF722", "J4509", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' The 退職３ inputs follow the same four-column pattern: J0111 and J0112 for 当初,
                    ' J0115 and J0116 for 中間.
                    Dim w_JHH_MB As Decimal                 '退職_Ｃ
                    w_JHH_MB = drJ("tb1_J0111")
                    Dim w_JHH_MC As Decimal                 '退職_Ｃ
                    w_JHH_MC = drJ("tb1_J0112")
                    Dim w_JHH_ME As Decimal                 '退職_Ｃ
                    w_JHH_ME = drJ("tb1_J0115")
                    Dim w_JHH_MF As Decimal                 '退職_Ｃ
                    w_JHH_MF = drJ("tb1_J0116")
                    '次---計 Ａ
                    Dim w_NA11 As Decimal                   'g-11
                    ' The 総合計Ａ inputs: J0131 minus J0135 forms its 調定 subtotal, and all four
                    ' values feed the J0133 difference.
                    w_NA11 = drJ("tb1_J0131")
                    Dim w_NA12 As Decimal                   'g-12
                    w_NA12 = drJ("tb1_J0132")
                    Dim w_NA13 As Decimal                   'g-13
                    w_NA13 = drJ("tb1_J0135")
                    Dim w_NA14 As Decimal                   'g-14
                    w_NA14 = drJ("tb1_J0136")
                    '次---計 Ｂ
                    Dim w_NB11 As Decimal                   'h-11
                    ' For 総合計Ｂ, J0147 (本算定減額) is added straight onto the 当初 決定 amount J0142 to
                    ' form the 決定 subtotal, with no rate applied.
                    w_NB11 = drJ("tb1_J0141")
                    Dim w_NB12 As Decimal                   'h-12
                    w_NB12 = drJ("tb1_J0142")
                    Dim w_NB13 As Decimal                   'h-13
                    w_NB13 = drJ("tb1_J0145")
                    Dim w_NB14 As Decimal                   'h-14
                    w_NB14 = drJ("tb1_J0146")
                    Dim w_NB15 As Decimal                   'h-15
                    w_NB15 = drJ("tb1_J0147")
                    '退職　Ａ
                    Dim w_NL11 As Decimal                   '退職ｶｯｺA
                    ' The (再掲) 退職被保険者等 Ａ inputs. Their 決定 subtotal is the one that applies 0.9
                    ' plus the base rate in a single rounding.
                    w_NL11 = drJ("tb1_J0161")
                    Dim w_NL12 As Decimal                   '退職ｶｯｺA
                    w_NL12 = drJ("tb1_J0162")
                    Dim w_NL13 As Decimal                   '退職ｶｯｺA
                    w_NL13 = drJ("tb1_J0165")
                    Dim w_NL14 As Decimal                   '退職ｶｯｺA
                    w_NL14 = drJ("tb1_J0166")
                    '退職　Ｂ
                    Dim w_NM11 As Decimal                   '退職ｶｯｺB
                    ' The (再掲) 退職被保険者等 Ｂ inputs. J0177 is added to J0172 the same way 総合計Ｂ adds
                    ' J0147.
                    w_NM11 = drJ("tb1_J0171")
                    Dim w_NM12 As Decimal                   '退職ｶｯｺB
                    w_NM12 = drJ("tb1_J0172")
                    Dim w_NM13 As Decimal                   '退職ｶｯｺB
                    w_NM13 = drJ("tb1_J0175")
                    Dim w_NM14 As Decimal                   '退職ｶｯｺB
                    w_NM14 = drJ("tb1_J0176")
                    Dim w_NM15 As Decimal                   '退職ｶｯｺB
                    w_NM15 = drJ("tb1_J0177")

                    '基礎率
                    Dim w_KISORITU As Decimal
                    ' The base rate is read from 基礎率 for the row's year with 区分コード 13. The same
                    ' rate is written to J0001 and used in both the 総合計Ａ and 再掲退職Ａ 決定 subtotals,
                    ' so every row of one year shares one rate.
                    w_KISORITU = Refer2("基礎率", "率", "年度 = '" & w_J_AkNENDO & "' And 区分コード = 13", "")

                    '一般Ａ 小計
                    Dim w_JA_SK1 As Decimal
                    ' The 一般Ａ 調定 subtotal is 当初 minus the first 中間 column. Its 決定 subtotal is 当初
                    ' 決定 plus 本算定減額, with no 9/10 factor. For example, J0011 = 5000 and J0015 =
                    ' 800 give 4200; J0012 = 4500 and J0017 = -100 give 4400.
                    w_JA_SK1 = w_JA_MA - w_JA_MD
                    Dim w_JA_SK2 As Decimal
                    w_JA_SK2 = w_JA_MB + w_JA_MF
                    '一般Ｃ１ 小計
                    Dim w_JC_SK1 As Decimal
                    ' The Ｃ１ 調定 subtotal is J0031 minus J0035. For example, 12345 from 当初 and 0
                    ' from 中間 give the 12345 that the 決定 formula below scales by 9/10.
                    w_JC_SK1 = w_JC_MC - w_JC_MG
                    Dim w_JC_SK2 As Decimal
                    ' The 決定 subtotal is 9/10 of the 調定 subtotal, rounded, plus the 本算定減額 amount.
                    ' For example, a subtotal of 12345 gives 11110.5 before _common.Round(…, 0, enmRoundType.ROUND_DOWN)
                    ' is applied. 長期 uses the same formula.
                    w_JC_SK2 = _common.Round(w_JC_SK1 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + w_JC_MI
                    '長期 小計
                    Dim w_JD_SK1 As Decimal
                    ' The 長期 調定 subtotal is J0051 minus J0055. Its 決定 subtotal uses the same
                    ' round-down-of-9/10-plus-本算定減額 formula as Ｃ１, with J0057 as the added term.
                    w_JD_SK1 = w_JD_ME - w_JD_MI
                    Dim w_JD_SK2 As Decimal
                    w_JD_SK2 = _common.Round(w_JD_SK1 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + w_JD_MK
                    '一般・長期 計
                    Dim w_JK_GK1 As Decimal
                    ' Five 調定 parts are added: 一般Ａ subtotal, 一般Ｂ lookup, Ｃ１ subtotal, Ｃ２ lookup
                    ' and 長期 subtotal. For example, 4200 + 300 + 12345 + 200 + 500 gives 17545,
                    ' which is written to J0061.
                    w_JK_GK1 = w_JA_SK1 + w_RITU + w_JC_SK1 + w_JC_MJ + w_JD_SK1
                    Dim w_JK_GK2 As Decimal
                    ' The 決定 parts are summed in the same order into w_JK_GK2, which becomes
                    ' J0062.
                    w_JK_GK2 = w_JA_SK2 + w_RITU2 + w_JC_SK2 + w_JC_MK + w_JD_SK2
                    '後期Ａ 小計
                    Dim w_JE_SK1 As Decimal
                    ' The 後期Ａ 調定 subtotal is J0071 minus J0075. Its 決定 subtotal is copied
                    ' unchanged from J0072.
                    w_JE_SK1 = w_JE_MB - w_JE_ME
                    Dim w_JE_SK2 As Decimal
                    w_JE_SK2 = w_JE_MC
                    '退職Ａ 小計
                    Dim w_JG_SK1 As Decimal
                    ' 退職Ａ uses the same pattern as 後期Ａ: J0091 minus J0095 for 調定, and J0092 as is
                    ' for 決定.
                    w_JG_SK1 = w_JG_MB - w_JG_ME
                    Dim w_JG_SK2 As Decimal
                    w_JG_SK2 = w_JG_MC
                    '退職３ 小計
                    Dim w_JHH_SK1 As Decimal
                    ' 退職３ uses the same pattern: J0111 minus J0115 for 調定, and J0112 as is for 決定.
                    w_JHH_SK1 = w_JHH_MB - w_JHH_ME
                    Dim w_JHH_SK2 As Decimal
                    w_JHH_SK2 = w_JHH_MC
                    '後期・退職 計
                    Dim w_JT_GK1 As Decimal
                    ' The 後期・退職 調定 total adds 後期Ａ, the 後期Ｂ lookup, 退職Ａ, the 退職Ｂ lookup and 退職３.
                    ' The matching 決定 total on the next lines becomes J0122.
                    w_JT_GK1 = w_JE_SK1 + w_JF_MB + w_JG_SK1 + w_JH_MB + w_JHH_SK1
                    Dim w_JT_GK2 As Decimal
                    w_JT_GK2 = w_JE_SK2 + w_JF_MC + w_JG_SK2 + w_JH_MC + w_JHH_SK2
                    '総合計Ａ 小計
                    Dim w_NA_SK1 As Decimal
                    ' The 総合計Ａ 調定 subtotal is J0131 minus J0135. It is both written to J0138 and
                    ' used as the base of the two separately rounded 決定 terms.
                    w_NA_SK1 = w_NA11 - w_NA13
                    Dim w_NA_SK2 As Decimal
                    ' The 9/10 part and the base-rate part are rounded separately and then added.
                    ' For example, with a subtotal of 1001 and a rate of 0.055, 900.9 and 55.055
                    ' are each passed through _common.Round(…, 0, enmRoundType.ROUND_DOWN) on their own. Merging them
                    ' into one rounding, as the 再掲退職Ａ line does, can shift the result by one.
                    w_NA_SK2 = _common.Round(w_NA_SK1 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(w_NA_SK1 * w_KISORITU, 0, enmRoundType.ROUND_DOWN)
                    '総合計Ｂ 小計
                    Dim w_NB_SK1 As Decimal
                    ' The 総合計Ｂ 調定 subtotal is J0141 minus J0145. Its 決定 subtotal is J0142 plus
                    ' J0147.
                    w_NB_SK1 = w_NB11 - w_NB13
                    Dim w_NB_SK2 As Decimal
                    w_NB_SK2 = w_NB12 + w_NB15
                    '総合計 合計
                    Dim w_NC_GK1 As Decimal
                    ' The 総合計 totals add the Ａ and Ｂ subtotals. For example, 9000 + 1000 gives
                    ' 10000 for J0151.
                    w_NC_GK1 = w_NA_SK1 + w_NB_SK1
                    Dim w_NC_GK2 As Decimal
                    w_NC_GK2 = w_NA_SK2 + w_NB_SK2
                    '再掲退職Ａ 小計
                    Dim w_NL_SK1 As Decimal
                    w_NL_SK1 = w_NL11 - w_NL13
                    Dim w_NL_SK2 As Decimal
                    ' Here the 9/10 factor and the base rate are combined before one call to
                    ' _common.Round. For example, a subtotal of 1001 and a rate of 0.055 give the
                    ' single product 1001 × 0.955 = 955.955 to round down.
                    w_NL_SK2 = _common.Round(w_NL_SK1 * (0.9 + w_KISORITU), 0, enmRoundType.ROUND_DOWN)
                    '再掲退職Ｂ 小計
                    Dim w_NM_SK1 As Decimal
                    ' The 再掲退職Ｂ 調定 subtotal is J0171 minus J0175. Its 決定 subtotal is J0172 plus
                    ' J0177.
                    w_NM_SK1 = w_NM11 - w_NM13
                    Dim w_NM_SK2 As Decimal
                    w_NM_SK2 = w_NM12 + w_NM15
                    '再掲退職 計
                    Dim w_NN_GK1 As Decimal
                    ' The 再掲退職 totals add the Ａ and Ｂ subtotals and are written to J0181 and
                    ' J0182.
                    w_NN_GK1 = w_NL_SK1 + w_NM_SK1
                    Dim w_NN_GK2 As Decimal
                    w_NN_GK2 = w_NL_SK2 + w_NM_SK2
                    'LOGIC
                    Dim w_ALL_GK1 As Decimal
                    ' The LOGIC totals add the four group totals. For example, 一般・長期 17545 + 後期・退職
                    ' 1500 + 総合計 10000 + 再掲 300 give 29345 for J0191; the 決定 side is summed the
                    ' same way for J0192.
                    w_ALL_GK1 = w_JK_GK1 + w_JT_GK1 + w_NC_GK1 + w_NN_GK1
                    Dim w_ALL_GK2 As Decimal
                    w_ALL_GK2 = w_JK_GK2 + w_JT_GK2 + w_NC_GK2 + w_NN_GK2

                    '更新
                    strUpd = "UPDATE JISY08K7 SET "
                    ' Each SET value is concatenated into the statement as the text form of the
                    ' computed number. J0001 receives the base rate fetched above.
                    strUpd = strUpd & " J0001 =  " & w_KISORITU
                    ' J0013 is 当初 調定 minus 当初 決定 minus both 中間 columns. For example, 5000 − 4500 −
                    ' 800 − 50 gives −350. The same four-term difference is used for J0033, J0053,
                    ' J0073, J0093, J0113, J0133, J0143, J0163 and J0173.
                    strUpd = strUpd & ",J0013 =  " & (w_JA_MA - w_JA_MB - w_JA_MD - w_JA_ME)
                    strUpd = strUpd & ",J0018 =  " & w_JA_SK1
                    strUpd = strUpd & ",J0019 =  " & w_JA_SK2
                    ' J0021 to J0027 are copied from JISY08KF722 columns J1501 to J1506 in order,
                    ' with J0024 left out. Each copy is a separate Refer2 lookup keyed by the
                    ' current row's NENDO, TCD, HCD and KBN.
                    strUpd = strUpd & ",J0021 =  " & Refer2("JISY08KF722", "J1501", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0022 =  " & Refer2("JISY08KF722", "J1502", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0023 =  " & Refer2("JISY08KF722", "J1503", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0025 =  " & Refer2("JISY08KF722", "J1504", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0026 =  " & Refer2("JISY08KF722", "J1505", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0027 =  " & Refer2("JISY08KF722", "J1506", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' These reuse the J1508 and J1509 values fetched before the subtotals, so
                    ' J0028 and J0029 match what went into the 一般・長期 totals.
                    strUpd = strUpd & ",J0028 =  " & w_RITU
                    strUpd = strUpd & ",J0029 =  " & w_RITU2
                    ' The Ｃ１ difference is J0031 − J0032 − J0035 − J0036. The Ｃ１ subtotals follow
                    ' in J0038 and J0039.
                    strUpd = strUpd & ",J0033 =  " & (w_JC_MC - w_JC_MD - w_JC_MG - w_JC_MH)
                    strUpd = strUpd & ",J0038 =  " & w_JC_SK1
                    strUpd = strUpd & ",J0039 =  " & w_JC_SK2
                    ' J0041 to J0047 are copied from J2501 to J2506 of JISY08KF722, again with no
                    ' value for J0044.
                    strUpd = strUpd & ",J0041 =  " & Refer2("JISY08KF722", "J2501", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0042 =  " & Refer2("JISY08KF722", "J2502", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0043 =  " & Refer2("JISY08KF722", "J2503", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0045 =  " & Refer2("JISY08KF722", "J2504", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0046 =  " & Refer2("JISY08KF722", "J2505", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0047 =  " & Refer2("JISY08KF722", "J2506", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' J0048 and J0049 reuse the Ｃ２ lookups that were also added into the 一般・長期
                    ' totals.
                    strUpd = strUpd & ",J0048 =  " & w_JC_MJ
                    strUpd = strUpd & ",J0049 =  " & w_JC_MK
                    ' The 長期 difference and subtotals are written in the same order as the Ｃ１
                    ' group.
                    strUpd = strUpd & ",J0053 =  " & (w_JD_ME - w_JD_MF - w_JD_MI - w_JD_MJ)
                    strUpd = strUpd & ",J0058 =  " & w_JD_SK1
                    strUpd = strUpd & ",J0059 =  " & w_JD_SK2
                    ' The 一般・長期 totals go to J0061 and J0062.
                    strUpd = strUpd & ",J0061 =  " & w_JK_GK1
                    strUpd = strUpd & ",J0062 =  " & w_JK_GK2
                    ' J0063 is set to zero on every row, as J0123 is for the 後期・退職 group.
                    strUpd = strUpd & ",J0063 =  " & 0
                    ' The 後期Ａ difference is J0071 − J0072 − J0075 − J0076, followed by its two
                    ' subtotals.
                    strUpd = strUpd & ",J0073 =  " & (w_JE_MB - w_JE_MC - w_JE_ME - w_JE_MF)
                    strUpd = strUpd & ",J0078 =  " & w_JE_SK1
                    strUpd = strUpd & ",J0079 =  " & w_JE_SK2
                    ' J0081 to J0086 are copied from J3501 to J3505 of JISY08KF722, skipping
                    ' J0084.
                    strUpd = strUpd & ",J0081 =  " & Refer2("JISY08KF722", "J3501", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0082 =  " & Refer2("JISY08KF722", "J3502", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0083 =  " & Refer2("JISY08KF722", "J3503", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0085 =  " & Refer2("JISY08KF722", "J3504", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0086 =  " & Refer2("JISY08KF722", "J3505", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' J0088 and J0089 reuse the 後期Ｂ subtotals already added into the 後期・退職 totals.
                    strUpd = strUpd & ",J0088 =  " & w_JF_MB
                    strUpd = strUpd & ",J0089 =  " & w_JF_MC
                    ' The 退職Ａ difference and subtotals are built from J0091, J0092, J0095 and
                    ' J0096.
                    strUpd = strUpd & ",J0093 =  " & (w_JG_MB - w_JG_MC - w_JG_ME - w_JG_MF)
                    strUpd = strUpd & ",J0098 =  " & w_JG_SK1
                    strUpd = strUpd & ",J0099 =  " & w_JG_SK2
                    ' J0101 to J0106 are copied from J4501 to J4505 of JISY08KF722, skipping
                    ' J0104.
                    strUpd = strUpd & ",J0101 =  " & Refer2("JISY08KF722", "J4501", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0102 =  " & Refer2("JISY08KF722", "J4502", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0103 =  " & Refer2("JISY08KF722", "J4503", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0105 =  " & Refer2("JISY08KF722", "J4504", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    strUpd = strUpd & ",J0106 =  " & Refer2("JISY08KF722", "J4505", _
                                    "NENDO = '" & drJ("tb1_NENDO") & "'" & _
                                    " And " & "TCD" & " = " & drJ("tb1_TCD") & _
                                    " And " & "HCD" & " = " & drJ("tb1_HCD") & _
                                    " And " & "KBN" & " = '" & w_J_AkKBN & "'" _
                                    , "")
                    ' J0108 and J0109 reuse the 退職Ｂ lookups.
                    strUpd = strUpd & ",J0108 =  " & w_JH_MB
                    strUpd = strUpd & ",J0109 =  " & w_JH_MC
                    ' The 退職３ difference and subtotals are built from J0111, J0112, J0115 and
                    ' J0116.
                    strUpd = strUpd & ",J0113 =  " & (w_JHH_MB - w_JHH_MC - w_JHH_ME - w_JHH_MF)
                    strUpd = strUpd & ",J0118 =  " & w_JHH_SK1
                    strUpd = strUpd & ",J0119 =  " & w_JHH_SK2
                    ' The 後期・退職 totals go to J0121 and J0122.
                    strUpd = strUpd & ",J0121 =  " & w_JT_GK1
                    strUpd = strUpd & ",J0122 =  " & w_JT_GK2
                    strUpd = strUpd & ",J0123 =  " & 0
                    ' The 総合計Ａ difference is followed by its subtotals, the 決定 one with the
                    ' base-rate term.
                    strUpd = strUpd & ",J0133 =  " & (w_NA11 - w_NA12 - w_NA13 - w_NA14)
                    strUpd = strUpd & ",J0138 =  " & w_NA_SK1
                    strUpd = strUpd & ",J0139 =  " & w_NA_SK2
                    ' The 総合計Ｂ difference is followed by its subtotals.
                    strUpd = strUpd & ",J0143 =  " & (w_NB11 - w_NB12 - w_NB13 - w_NB14)
                    strUpd = strUpd & ",J0148 =  " & w_NB_SK1
                    strUpd = strUpd & ",J0149 =  " & w_NB_SK2
                    ' The 総合計 totals add Ａ and Ｂ.
                    strUpd = strUpd & ",J0151 =  " & w_NC_GK1
                    strUpd = strUpd & ",J0152 =  " & w_NC_GK2
                    ' The 再掲退職Ａ difference is followed by its subtotals; J0169 carries the
                    ' single-rounding result.
                    strUpd = strUpd & ",J0163 =  " & (w_NL11 - w_NL12 - w_NL13 - w_NL14)
                    strUpd = strUpd & ",J0168 =  " & w_NL_SK1
                    strUpd = strUpd & ",J0169 =  " & w_NL_SK2
                    ' The 再掲退職Ｂ difference is followed by its subtotals.
                    strUpd = strUpd & ",J0173 =  " & (w_NM11 - w_NM12 - w_NM13 - w_NM14)
                    strUpd = strUpd & ",J0178 =  " & w_NM_SK1
                    strUpd = strUpd & ",J0179 =  " & w_NM_SK2
                    ' The 再掲退職 totals.
                    strUpd = strUpd & ",J0181 =  " & w_NN_GK1
                    strUpd = strUpd & ",J0182 =  " & w_NN_GK2
                    ' J0191 and J0192 hold the LOGIC totals summed over the four groups.
                    strUpd = strUpd & ",J0191 =  " & w_ALL_GK1
                    strUpd = strUpd & ",J0192 =  " & w_ALL_GK2
                    ' J0193 is the 決定 total divided by the 調定 total, rounded to 8 decimal places.
                    ' When the 調定 total is zero it is written as 0, so the division is never
                    ' attempted. For example, 28025 / 29345 is passed to _common.Round with 8
                    ' places.
                    strUpd = strUpd & ",J0193 =  " & If(w_ALL_GK1 = 0, 0, _common.Round(w_ALL_GK2 / w_ALL_GK1, 8, enmRoundType.ROUND_OFF))
                    ' The PKSEQ of the row just read limits the UPDATE to that single record.
                    strUpd += " where PKSEQ = " & drJ("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE is sent on its own as soon as it is built, while the
                    ' reader is still positioned on that row.
                    _database.ExecuteSql(strUpd)
                Loop

            End If

            ' Reached after the last row is processed, or directly when the query returned no
            ' rows.
            J070224更 = True

        Catch mySqlExcept As Exception
            ' The message is prefixed with the method name, and the original exception is passed
            ' as the inner exception so its details survive the rethrow.
            Throw New Exception("J070224更 " + mySqlExcept.Message, mySqlExcept)
        Finally
            ' Runs on success and on failure alike, so the reader opened by ExecuteSql2 is
            ' released either way.
            If drJ IsNot Nothing Then drJ.Dispose()
        End Try

    End Function


End Class
