' Recalculates the derived amount columns of the HENY091 rows chosen for the current FiscalYear
' and PrefectureNumber, and writes each row back with its own UPDATE. One SELECT reads each row's
' base amounts and its ten input flags. For each row the code then picks a rate from 基礎率 by HCD
' range, fetches further amounts from HENY09F12 through Refer2, and computes group values,
' subtotals and grand totals. A group's two computed columns are recomputed only while its 入力フラグ
' is 0; otherwise the stored values flow into the totals. The method returns True once every row
' has been updated, and wraps any failure in an exception prefixed with the method name.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 chooses which insurers are processed. With 0 only the row whose HCD equals
    ''' InsurerNumber is taken. With 1 every HCD whose 保険者マスタ row has SEL = 1 is taken. Any other
    ''' value matches no rows, and the method still returns True.
    ''' </summary>
    Public Function H0801更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained
        ' before it disposes it.
        Dim odrHENY091 As OdbcDataReader = Nothing

        ' Default result. Every path either reaches the True assignment after the loop or throws,
        ' so a caller never actually receives False.
        H0801更 = False
        'SELECT
        Dim strSQL As String = "select "
        ' Every selected column is aliased with a tb1_ prefix, and the loop reads values only by
        ' those alias names. Renaming a column here means changing every odrHENY091("tb1_...")
        ' lookup below as well.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H0001 as tb1_H0001"
        strSQL = strSQL & ",tb1.H0011 as tb1_H0011"
        strSQL = strSQL & ",tb1.H0012 as tb1_H0012"
        strSQL = strSQL & ",tb1.H0013 as tb1_H0013"
        strSQL = strSQL & ",tb1.H0014 as tb1_H0014"
        strSQL = strSQL & ",tb1.H0015 as tb1_H0015"
        strSQL = strSQL & ",tb1.H0016 as tb1_H0016"
        strSQL = strSQL & ",tb1.H0017 as tb1_H0017"
        strSQL = strSQL & ",tb1.H0018 as tb1_H0018"
        strSQL = strSQL & ",tb1.H0019 as tb1_H0019"
        strSQL = strSQL & ",tb1.H0021 as tb1_H0021"
        strSQL = strSQL & ",tb1.H0022 as tb1_H0022"
        strSQL = strSQL & ",tb1.H0023 as tb1_H0023"
        strSQL = strSQL & ",tb1.H0024 as tb1_H0024"
        strSQL = strSQL & ",tb1.H0025 as tb1_H0025"
        strSQL = strSQL & ",tb1.H0026 as tb1_H0026"
        strSQL = strSQL & ",tb1.H0027 as tb1_H0027"
        strSQL = strSQL & ",tb1.H0028 as tb1_H0028"
        strSQL = strSQL & ",tb1.H0029 as tb1_H0029"
        strSQL = strSQL & ",tb1.H0031 as tb1_H0031"
        strSQL = strSQL & ",tb1.H0032 as tb1_H0032"
        strSQL = strSQL & ",tb1.H0033 as tb1_H0033"
        strSQL = strSQL & ",tb1.H0034 as tb1_H0034"
        strSQL = strSQL & ",tb1.H0035 as tb1_H0035"
        strSQL = strSQL & ",tb1.H0036 as tb1_H0036"
        strSQL = strSQL & ",tb1.H0037 as tb1_H0037"
        strSQL = strSQL & ",tb1.H0038 as tb1_H0038"
        strSQL = strSQL & ",tb1.H0039 as tb1_H0039"
        strSQL = strSQL & ",tb1.H0041 as tb1_H0041"
        strSQL = strSQL & ",tb1.H0042 as tb1_H0042"
        strSQL = strSQL & ",tb1.H0043 as tb1_H0043"
        strSQL = strSQL & ",tb1.H0044 as tb1_H0044"
        strSQL = strSQL & ",tb1.H0045 as tb1_H0045"
        strSQL = strSQL & ",tb1.H0046 as tb1_H0046"
        strSQL = strSQL & ",tb1.H0047 as tb1_H0047"
        strSQL = strSQL & ",tb1.H0048 as tb1_H0048"
        strSQL = strSQL & ",tb1.H0049 as tb1_H0049"
        strSQL = strSQL & ",tb1.H0051 as tb1_H0051"
        strSQL = strSQL & ",tb1.H0052 as tb1_H0052"
        strSQL = strSQL & ",tb1.H0053 as tb1_H0053"
        strSQL = strSQL & ",tb1.H0054 as tb1_H0054"
        strSQL = strSQL & ",tb1.H0055 as tb1_H0055"
        strSQL = strSQL & ",tb1.H0056 as tb1_H0056"
        strSQL = strSQL & ",tb1.H0057 as tb1_H0057"
        strSQL = strSQL & ",tb1.H0058 as tb1_H0058"
        strSQL = strSQL & ",tb1.H0059 as tb1_H0059"
        strSQL = strSQL & ",tb1.H0061 as tb1_H0061"
        strSQL = strSQL & ",tb1.H0062 as tb1_H0062"
        strSQL = strSQL & ",tb1.H0063 as tb1_H0063"
        strSQL = strSQL & ",tb1.H0071 as tb1_H0071"
        strSQL = strSQL & ",tb1.H0072 as tb1_H0072"
        strSQL = strSQL & ",tb1.H0073 as tb1_H0073"
        strSQL = strSQL & ",tb1.H0074 as tb1_H0074"
        strSQL = strSQL & ",tb1.H0075 as tb1_H0075"
        strSQL = strSQL & ",tb1.H0077 as tb1_H0077"
        strSQL = strSQL & ",tb1.H0078 as tb1_H0078"
        strSQL = strSQL & ",tb1.H0081 as tb1_H0081"
        strSQL = strSQL & ",tb1.H0082 as tb1_H0082"
        strSQL = strSQL & ",tb1.H0083 as tb1_H0083"
        strSQL = strSQL & ",tb1.H0084 as tb1_H0084"
        strSQL = strSQL & ",tb1.H0085 as tb1_H0085"
        strSQL = strSQL & ",tb1.H0087 as tb1_H0087"
        strSQL = strSQL & ",tb1.H0088 as tb1_H0088"
        strSQL = strSQL & ",tb1.H0091 as tb1_H0091"
        strSQL = strSQL & ",tb1.H0092 as tb1_H0092"
        strSQL = strSQL & ",tb1.H0093 as tb1_H0093"
        strSQL = strSQL & ",tb1.H0094 as tb1_H0094"
        strSQL = strSQL & ",tb1.H0095 as tb1_H0095"
        strSQL = strSQL & ",tb1.H0097 as tb1_H0097"
        strSQL = strSQL & ",tb1.H0098 as tb1_H0098"
        strSQL = strSQL & ",tb1.H0101 as tb1_H0101"
        strSQL = strSQL & ",tb1.H0102 as tb1_H0102"
        strSQL = strSQL & ",tb1.H0103 as tb1_H0103"
        strSQL = strSQL & ",tb1.H0104 as tb1_H0104"
        strSQL = strSQL & ",tb1.H0105 as tb1_H0105"
        strSQL = strSQL & ",tb1.H0107 as tb1_H0107"
        strSQL = strSQL & ",tb1.H0108 as tb1_H0108"
        strSQL = strSQL & ",tb1.H0111 as tb1_H0111"
        strSQL = strSQL & ",tb1.H0112 as tb1_H0112"
        strSQL = strSQL & ",tb1.H0113 as tb1_H0113"
        strSQL = strSQL & ",tb1.H0114 as tb1_H0114"
        strSQL = strSQL & ",tb1.H0115 as tb1_H0115"
        strSQL = strSQL & ",tb1.H0117 as tb1_H0117"
        strSQL = strSQL & ",tb1.H0118 as tb1_H0118"
        strSQL = strSQL & ",tb1.H0121 as tb1_H0121"
        strSQL = strSQL & ",tb1.H0122 as tb1_H0122"
        strSQL = strSQL & ",tb1.H0123 as tb1_H0123"
        strSQL = strSQL & ",tb1.H0131 as tb1_H0131"
        strSQL = strSQL & ",tb1.H0132 as tb1_H0132"
        strSQL = strSQL & ",tb1.H0133 as tb1_H0133"
        strSQL = strSQL & ",tb1.H0134 as tb1_H0134"
        strSQL = strSQL & ",tb1.H0135 as tb1_H0135"
        strSQL = strSQL & ",tb1.H0136 as tb1_H0136"
        strSQL = strSQL & ",tb1.H0137 as tb1_H0137"
        strSQL = strSQL & ",tb1.H0138 as tb1_H0138"
        strSQL = strSQL & ",tb1.H0139 as tb1_H0139"
        strSQL = strSQL & ",tb1.H0141 as tb1_H0141"
        strSQL = strSQL & ",tb1.H0142 as tb1_H0142"
        strSQL = strSQL & ",tb1.H0143 as tb1_H0143"
        strSQL = strSQL & ",tb1.H0144 as tb1_H0144"
        strSQL = strSQL & ",tb1.H0145 as tb1_H0145"
        strSQL = strSQL & ",tb1.H0146 as tb1_H0146"
        strSQL = strSQL & ",tb1.H0147 as tb1_H0147"
        strSQL = strSQL & ",tb1.H0148 as tb1_H0148"
        strSQL = strSQL & ",tb1.H0149 as tb1_H0149"
        strSQL = strSQL & ",tb1.H0151 as tb1_H0151"
        strSQL = strSQL & ",tb1.H0152 as tb1_H0152"
        strSQL = strSQL & ",tb1.H0161 as tb1_H0161"
        strSQL = strSQL & ",tb1.H0162 as tb1_H0162"
        strSQL = strSQL & ",tb1.H0163 as tb1_H0163"
        strSQL = strSQL & ",tb1.H0164 as tb1_H0164"
        strSQL = strSQL & ",tb1.H0165 as tb1_H0165"
        strSQL = strSQL & ",tb1.H0166 as tb1_H0166"
        strSQL = strSQL & ",tb1.H0167 as tb1_H0167"
        strSQL = strSQL & ",tb1.H0168 as tb1_H0168"
        strSQL = strSQL & ",tb1.H0171 as tb1_H0171"
        strSQL = strSQL & ",tb1.H0172 as tb1_H0172"
        strSQL = strSQL & ",tb1.H0173 as tb1_H0173"
        strSQL = strSQL & ",tb1.H0174 as tb1_H0174"
        strSQL = strSQL & ",tb1.H0175 as tb1_H0175"
        strSQL = strSQL & ",tb1.H0176 as tb1_H0176"
        strSQL = strSQL & ",tb1.H0177 as tb1_H0177"
        strSQL = strSQL & ",tb1.H0178 as tb1_H0178"
        strSQL = strSQL & ",tb1.H0181 as tb1_H0181"
        strSQL = strSQL & ",tb1.H0182 as tb1_H0182"
        strSQL = strSQL & ",tb1.H0191 as tb1_H0191"
        strSQL = strSQL & ",tb1.H0192 as tb1_H0192"
        strSQL = strSQL & ",tb1.H0193 as tb1_H0193"
        ' The ten 入力フラグ columns each control one pair of computed columns (01 → H0017/H0018, 02 →
        ' H0037/H0038, up to 10 → H0177/H0178). A value of 0 means recompute, and anything else
        ' means keep the stored values.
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

        ' Only the single table HENY091 is read. The 保険者マスタ check in the WHERE clause is a
        ' correlated subquery, not a join, so it adds no columns.
        strSQL = strSQL & " from HENY091 as tb1"

        ' NENDO and TCD are fixed to FiscalYear and PrefectureNumber. gikbn1 is spliced in as a
        ' literal on both sides of the OR, so exactly one branch can be true for the whole query.
        ' The final range test limits every branch to HCD between 001 and 887, which is also the
        ' full span the rate choice below covers.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                 & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
                 & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                 & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                 & "  and  tb1.HCD between 001 and 887 "

        ' Everything from the query to the last UPDATE sits in one Try, so a failure on any row
        ' stops the remaining rows. Rows already updated stay as written.
        Try

            'Run Query
            odrHENY091 = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped entirely and the method still reports
            ' success.
            If odrHENY091.HasRows Then

                ' Each iteration handles one HENY091 row from start to finish: read the base
                ' values, look up the extra amounts, compute, then update that row by PKSEQ.
                Do While odrHENY091.Read

                    ' The rate depends only on the HCD range. 001–299 uses the 基礎率 row with 区分コード
                    ' 01, 300–887 uses 区分コード 05, and anything else uses 0. It is rounded to 4
                    ' places before use. For example, HCD "150" takes the 区分コード 01 rate, and that
                    ' same rounded value later feeds H0138, H0168 and H0001.
                    Dim dec実受診率 As Decimal = _commonHelper.Round(If(odrHENY091("tb1_HCD") >= "001" And odrHENY091("tb1_HCD") <= "299", Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""), If(odrHENY091("tb1_HCD") >= "300" And odrHENY091("tb1_HCD") <= "887", Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 0)), 4, enmRoundType.ROUND_OFF)

                    ' These are the first group's base amounts. H0011, H0012, H0014 and H0016 feed
                    ' H0017/H0018, and all but H0016 feed H0013.
                    Dim H0011 As Decimal
                    Dim H0012 As Decimal
                    Dim H0014 As Decimal
                    Dim H0015 As Decimal
                    Dim H0016 As Decimal
                    Dim H0019 As Decimal

                    ' Each assignment converts the reader's Object to Decimal. A database NULL in
                    ' any of these columns cannot convert, so it ends up as the wrapped exception
                    ' from the Catch block.
                    H0011 = odrHENY091("tb1_H0011")
                    H0012 = odrHENY091("tb1_H0012")
                    H0014 = odrHENY091("tb1_H0014")
                    H0015 = odrHENY091("tb1_H0015")
                    H0016 = odrHENY091("tb1_H0016")
                    H0019 = odrHENY091("tb1_H0019")

                    '推定療養費　金額　(外来)
                    Dim dec推定療養費_金額_外来 As Decimal = Refer2("HENY09F12", "H1502", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '推定療養費　金額　(訪問看護)
                    Dim dec推定療養費_金額_訪問看護 As Decimal = Refer2("HENY09F12", "H1506", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '推定療養費　金額　(訪問看護(補正後))
                    Dim dec推定療養費_金額_訪問看護_補正後 As Decimal = Refer2("HENY09F12", "H1508", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '推定療養費　金額　(移送費)
                    Dim dec推定療養費_金額_移送費 As Decimal = Refer2("HENY09F12", "H1509", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    ' These six columns are the second group's inputs, used for H0033, H0037 and
                    ' H0038. The HENY09F12 lookups above and below all use this row's NENDO, TCD
                    ' and HCD as their key. Because of the WHERE clause, NENDO always equals
                    ' FiscalYear and TCD always equals PrefectureNumber.
                    Dim H0031 As Decimal
                    Dim H0032 As Decimal
                    Dim H0034 As Decimal
                    Dim H0035 As Decimal
                    Dim H0036 As Decimal
                    Dim H0039 As Decimal

                    H0031 = odrHENY091("tb1_H0031")
                    H0032 = odrHENY091("tb1_H0032")
                    H0034 = odrHENY091("tb1_H0034")
                    H0035 = odrHENY091("tb1_H0035")
                    H0036 = odrHENY091("tb1_H0036")
                    H0039 = odrHENY091("tb1_H0039")

                    '標準負担額差額　金額　(食事)
                    Dim dec標準負担額差額_金額_食事 As Decimal = Refer2("HENY09F12", "H2502", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '標準負担額差額　金額　(訪問看護)
                    Dim dec標準負担額差額_金額_訪問看護 As Decimal = Refer2("HENY09F12", "H2506", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '標準負担額差額　金額　(訪問看護(補正後))
                    Dim dec標準負担額差額_金額_訪問看護_補正後 As Decimal = Refer2("HENY09F12", "H2508", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '標準負担額差額　金額　(移送費)
                    Dim dec標準負担額差額_金額_移送費 As Decimal = Refer2("HENY09F12", "H2509", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    ' This block holds the inputs for two groups. H0051–H0059 feed
                    ' H0053/H0057/H0058 under flag 03, and H0071–H0075 feed H0073/H0077/H0078
                    ' under flag 04.
                    Dim H0051 As Decimal
                    Dim H0052 As Decimal
                    Dim H0054 As Decimal
                    Dim H0055 As Decimal
                    Dim H0056 As Decimal
                    Dim H0059 As Decimal
                    Dim H0071 As Decimal
                    Dim H0072 As Decimal
                    Dim H0074 As Decimal
                    Dim H0075 As Decimal

                    H0051 = odrHENY091("tb1_H0051")
                    H0052 = odrHENY091("tb1_H0052")
                    H0054 = odrHENY091("tb1_H0054")
                    H0055 = odrHENY091("tb1_H0055")
                    H0056 = odrHENY091("tb1_H0056")
                    H0059 = odrHENY091("tb1_H0059")
                    H0071 = odrHENY091("tb1_H0071")
                    H0072 = odrHENY091("tb1_H0072")
                    H0074 = odrHENY091("tb1_H0074")
                    H0075 = odrHENY091("tb1_H0075")

                    '特定疾病療養費　金額　(外来)
                    Dim dec特定疾病療養費_金額_外来 As Decimal = Refer2("HENY09F12", "H3502", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '特定疾病療養費　金額　(移送費)
                    Dim dec特定疾病療養費_金額_移送費 As Decimal = Refer2("HENY09F12", "H3508", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '特定疾病療養費　金額　(食事)
                    Dim dec特定疾病療養費_金額_食事 As Decimal = Refer2("HENY09F12", "H3509", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    ' These are inputs for H0093, H0097 and H0098, the group governed by 入力フラグ05.
                    Dim H0091 As Decimal
                    Dim H0092 As Decimal
                    Dim H0094 As Decimal
                    Dim H0095 As Decimal

                    H0091 = odrHENY091("tb1_H0091")
                    H0092 = odrHENY091("tb1_H0092")
                    H0094 = odrHENY091("tb1_H0094")
                    H0095 = odrHENY091("tb1_H0095")

                    '移送費　金額　(移送費)
                    Dim dec移送費_金額_移送費 As Decimal = Refer2("HENY09F12", "H4502", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '移送費　金額　(食事)
                    Dim dec移送費_金額_食事 As Decimal = Refer2("HENY09F12", "H4508", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    '移送費　金額　(訪問看護(補正後))
                    Dim dec移送費_金額_訪問看護_補正後 As Decimal = Refer2("HENY09F12", "H4509", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    ' This block holds the base amounts for the remaining five groups: 111–115
                    ' (flag 06), 131–139 (flag 07), 141–149 (flag 08), 161–165 (flag 09) and
                    ' 171–176 (flag 10).
                    Dim H0111 As Decimal
                    Dim H0112 As Decimal
                    Dim H0114 As Decimal
                    Dim H0115 As Decimal
                    Dim H0131 As Decimal
                    Dim H0132 As Decimal
                    Dim H0134 As Decimal
                    Dim H0135 As Decimal
                    Dim H0136 As Decimal
                    Dim H0139 As Decimal
                    Dim H0141 As Decimal
                    Dim H0142 As Decimal
                    Dim H0144 As Decimal
                    Dim H0145 As Decimal
                    Dim H0146 As Decimal
                    Dim H0149 As Decimal
                    Dim H0161 As Decimal
                    Dim H0162 As Decimal
                    Dim H0164 As Decimal
                    Dim H0165 As Decimal
                    Dim H0171 As Decimal
                    Dim H0172 As Decimal
                    Dim H0174 As Decimal
                    Dim H0175 As Decimal
                    Dim H0176 As Decimal

                    H0111 = odrHENY091("tb1_H0111")
                    H0112 = odrHENY091("tb1_H0112")
                    H0114 = odrHENY091("tb1_H0114")
                    H0115 = odrHENY091("tb1_H0115")
                    H0131 = odrHENY091("tb1_H0131")
                    H0132 = odrHENY091("tb1_H0132")
                    H0134 = odrHENY091("tb1_H0134")
                    H0135 = odrHENY091("tb1_H0135")
                    H0136 = odrHENY091("tb1_H0136")
                    H0139 = odrHENY091("tb1_H0139")
                    H0141 = odrHENY091("tb1_H0141")
                    H0142 = odrHENY091("tb1_H0142")
                    H0144 = odrHENY091("tb1_H0144")
                    H0145 = odrHENY091("tb1_H0145")
                    H0146 = odrHENY091("tb1_H0146")
                    H0149 = odrHENY091("tb1_H0149")
                    H0161 = odrHENY091("tb1_H0161")
                    H0162 = odrHENY091("tb1_H0162")
                    H0164 = odrHENY091("tb1_H0164")
                    H0165 = odrHENY091("tb1_H0165")
                    H0171 = odrHENY091("tb1_H0171")
                    H0172 = odrHENY091("tb1_H0172")
                    H0174 = odrHENY091("tb1_H0174")
                    H0175 = odrHENY091("tb1_H0175")
                    H0176 = odrHENY091("tb1_H0176")

                    '--------------------------
                    '計
                    '--------------------------
                    Dim H0017 As Decimal
                    ' Each pair below is either recomputed from the base amounts or copied from
                    ' the stored row, depending on the group's flag. The sums (H0061, H0062,
                    ' H0121, H0122, H0151, H0152, H0181, H0182, H0191, H0192) are always
                    ' recomputed, whatever the flags.
                    Dim H0018 As Decimal
                    Dim H0037 As Decimal
                    Dim H0038 As Decimal
                    Dim H0057 As Decimal
                    Dim H0058 As Decimal
                    Dim H0061 As Decimal
                    Dim H0062 As Decimal
                    Dim H0077 As Decimal
                    Dim H0078 As Decimal
                    Dim H0097 As Decimal
                    Dim H0098 As Decimal
                    Dim H0117 As Decimal
                    Dim H0118 As Decimal
                    Dim H0121 As Decimal
                    Dim H0122 As Decimal
                    Dim H0137 As Decimal
                    Dim H0138 As Decimal
                    Dim H0147 As Decimal
                    Dim H0148 As Decimal
                    Dim H0151 As Decimal
                    Dim H0152 As Decimal
                    Dim H0167 As Decimal
                    Dim H0168 As Decimal
                    Dim H0177 As Decimal
                    Dim H0178 As Decimal
                    Dim H0181 As Decimal
                    Dim H0182 As Decimal
                    Dim H0191 As Decimal
                    Dim H0192 As Decimal

                    ' Under flag 0 the value is recomputed: H0011 = 1000 and H0014 = 150 give
                    ' H0017 = 850. With any other flag value the stored H0017 is kept unchanged,
                    ' even if the base amounts have since moved.
                    H0017 = If(odrHENY091("tb1_入力フラグ01") = 0, H0011 - H0014, odrHENY091("tb1_H0017"))

                    H0018 = If(odrHENY091("tb1_入力フラグ01") = 0, H0012 + H0016, odrHENY091("tb1_H0018"))

                    H0037 = If(odrHENY091("tb1_入力フラグ02") = 0, H0031 - H0034, odrHENY091("tb1_H0037"))

                    ' H0038 is built from the just-computed H0037, so H0037 must be assigned
                    ' first. Example: H0037 = 850 gives 850 × 7 / 10 = 595, rounded to 0 places.
                    ' With H0039 = 20 and H0036 = 30, H0038 = 595 − 20 + 30 = 605.
                    H0038 = If(odrHENY091("tb1_入力フラグ02") = 0, _commonHelper.Round(H0037 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - H0039 + H0036, odrHENY091("tb1_H0038"))

                    H0057 = If(odrHENY091("tb1_入力フラグ03") = 0, H0051 - H0054, odrHENY091("tb1_H0057"))

                    ' This follows the same pattern as H0038 but uses the 05x columns. It depends
                    ' on H0057 from the line above.
                    H0058 = If(odrHENY091("tb1_入力フラグ03") = 0, _commonHelper.Round(H0057 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - H0059 + H0056, odrHENY091("tb1_H0058"))

                    ' H0061 adds the three computed first columns (H0017, H0037, H0057) to the
                    ' HENY09F12 values H1508 and H2508. H0062 adds the second columns (H0018,
                    ' H0038, H0058) to H1509 and H2509. Each sum runs even when its parts came
                    ' from stored values under a nonzero flag.
                    H0061 = H0017 + dec推定療養費_金額_訪問看護_補正後 + H0037 + dec標準負担額差額_金額_訪問看護_補正後 + H0057
                    H0062 = H0018 + dec推定療養費_金額_移送費 + H0038 + dec標準負担額差額_金額_移送費 + H0058

                    H0077 = If(odrHENY091("tb1_入力フラグ04") = 0, H0071 - H0074, odrHENY091("tb1_H0077"))

                    ' Unlike groups 01–03, the second column of groups 04, 05 and 06 is just the
                    ' base amount H0072, H0092 or H0112, with no rate or adjustment applied.
                    H0078 = If(odrHENY091("tb1_入力フラグ04") = 0, H0072, odrHENY091("tb1_H0078"))

                    H0097 = If(odrHENY091("tb1_入力フラグ05") = 0, H0091 - H0094, odrHENY091("tb1_H0097"))

                    H0098 = If(odrHENY091("tb1_入力フラグ05") = 0, H0092, odrHENY091("tb1_H0098"))

                    H0117 = If(odrHENY091("tb1_入力フラグ06") = 0, H0111 - H0114, odrHENY091("tb1_H0117"))

                    H0118 = If(odrHENY091("tb1_入力フラグ06") = 0, H0112, odrHENY091("tb1_H0118"))

                    ' H0121 adds H0077, H0097 and H0117 to the looked-up H3508 and H4508. H0122
                    ' adds H0078, H0098 and H0118 to H3509 and H4509.
                    H0121 = H0077 + dec特定疾病療養費_金額_移送費 + H0097 + dec移送費_金額_食事 + H0117
                    H0122 = H0078 + dec特定疾病療養費_金額_食事 + H0098 + dec移送費_金額_訪問看護_補正後 + H0118

                    H0137 = If(odrHENY091("tb1_入力フラグ07") = 0, H0131 - H0134, odrHENY091("tb1_H0137"))

                    ' Here the rate enters alongside the fixed 7/10. Example: H0137 = 1000 and a
                    ' rate of 0.05 give 700 − H0139 + 50. With H0139 = 100 that makes H0138 = 650.
                    ' Both products are rounded to 0 places separately before being combined.
                    H0138 = If(odrHENY091("tb1_入力フラグ07") = 0, _commonHelper.Round(H0137 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - H0139 + _commonHelper.Round(H0137 * dec実受診率, 0, enmRoundType.ROUND_DOWN), odrHENY091("tb1_H0138"))

                    H0147 = If(odrHENY091("tb1_入力フラグ08") = 0, H0141 - H0144, odrHENY091("tb1_H0147"))

                    ' This is the same shape as H0018: a difference for the first column and a sum
                    ' of two base amounts (H0142 + H0146) for the second.
                    H0148 = If(odrHENY091("tb1_入力フラグ08") = 0, H0142 + H0146, odrHENY091("tb1_H0148"))

                    ' H0151 and H0152 add only the two groups under flags 07 and 08. No HENY09F12
                    ' values enter these subtotals.
                    H0151 = H0137 + H0147
                    H0152 = H0138 + H0148

                    H0167 = If(odrHENY091("tb1_入力フラグ09") = 0, H0161 - H0164, odrHENY091("tb1_H0167"))

                    ' The rate is added to 0.7 and a single product is rounded. Example: H0167 =
                    ' 1000 and a rate of 0.05 give 1000 × 0.75 = 750.
                    H0168 = If(odrHENY091("tb1_入力フラグ09") = 0, _commonHelper.Round(H0167 * (0.7 + dec実受診率), 0, enmRoundType.ROUND_DOWN), odrHENY091("tb1_H0168"))

                    H0177 = If(odrHENY091("tb1_入力フラグ10") = 0, H0171 - H0174, odrHENY091("tb1_H0177"))

                    H0178 = If(odrHENY091("tb1_入力フラグ10") = 0, H0172 + H0176, odrHENY091("tb1_H0178"))

                    ' H0181 and H0182 combine the groups under flags 09 and 10, in the same way
                    ' H0151/H0152 combine 07 and 08.
                    H0181 = H0167 + H0177
                    H0182 = H0168 + H0178

                    ' The grand totals are the four subtotals summed. They must come after every
                    ' subtotal above, because each subtotal is a fresh local value and not the
                    ' stored one.
                    H0191 = H0061 + H0121 + H0151 + H0181
                    H0192 = H0062 + H0122 + H0152 + H0182

                    Dim wk_sql As String
                    ' The UPDATE is assembled as text for the current row only. Every value is
                    ' concatenated in directly, so each SET item is the string form of the
                    ' computed Decimal or of the Refer2 result.
                    wk_sql = "UPDATE HENY091 SET "
                    ' H0001 stores the same rate used in the calculations. It was already rounded
                    ' to 4 places, so this second rounding leaves it as computed.
                    wk_sql &= " H0001 =  " & _commonHelper.Round(dec実受診率, 4, enmRoundType.ROUND_OFF)

                    ' The …3 columns are always recomputed, whatever the flags. Example: H0011 =
                    ' 1000, H0012 = 300, H0014 = 150 and H0015 = 50 give H0013 = 500.
                    wk_sql &= ",H0013 =  " & H0011 - H0012 - H0014 - H0015

                    wk_sql &= ",H0017 =  " & H0017

                    wk_sql &= ",H0018 =  " & H0018

                    ' Some HENY09F12 columns (H1501, H1503–H1505, H1311 and their counterparts in
                    ' the other groups) are written straight through without being used in any
                    ' total. Others were fetched earlier because the totals also need them.
                    wk_sql &= ",H0021 =  " & Refer2("HENY09F12", "H1501", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    wk_sql &= ",H0022 =  " & dec推定療養費_金額_外来

                    wk_sql &= ",H0023 =  " & Refer2("HENY09F12", "H1503", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0024 =  " & Refer2("HENY09F12", "H1504", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0025 =  " & Refer2("HENY09F12", "H1505", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0026 =  " & dec推定療養費_金額_訪問看護

                    wk_sql &= ",H0027 =  " & dec推定療養費_金額_訪問看護_補正後
                    wk_sql &= ",H0028 =  " & dec推定療養費_金額_移送費
                    wk_sql &= ",H0029 =  " & Refer2("HENY09F12", "H1311", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    ' This is the same four-way difference as H0013, applied to the 03x base
                    ' amounts. H0053, H0073, H0093, H0113, H0133, H0143, H0163 and H0173 below
                    ' follow the same pattern.
                    wk_sql &= ",H0033 =  " & H0031 - H0032 - H0034 - H0035

                    wk_sql &= ",H0037 =  " & H0037

                    wk_sql &= ",H0038 =  " & H0038

                    wk_sql &= ",H0041 =  " & Refer2("HENY09F12", "H2501", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0042 =  " & dec標準負担額差額_金額_食事

                    wk_sql &= ",H0043 =  " & Refer2("HENY09F12", "H2503", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    wk_sql &= ",H0044 =  " & Refer2("HENY09F12", "H2504", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    wk_sql &= ",H0045 =  " & Refer2("HENY09F12", "H2505", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    wk_sql &= ",H0046 =  " & dec標準負担額差額_金額_訪問看護

                    wk_sql &= ",H0047 =  " & dec標準負担額差額_金額_訪問看護_補正後
                    wk_sql &= ",H0048 =  " & dec標準負担額差額_金額_移送費
                    wk_sql &= ",H0049 =  " & Refer2("HENY09F12", "H2311", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0053 =  " & H0051 - H0052 - H0054 - H0055

                    wk_sql &= ",H0057 =  " & H0057

                    wk_sql &= ",H0058 =  " & H0058

                    ' These write the subtotals exactly as computed above. Any rounding already
                    ' happened in the group values they are built from.
                    wk_sql &= ",H0061 =  " & H0061
                    wk_sql &= ",H0062 =  " & H0062
                    ' This is filled only for HCD 001–299; every other HCD gets 0. It is H1502 +
                    ' H1506 − H1509 plus H2502 + H2506 − H2509. For example, 400 + 100 − 50 + (30
                    ' + 20 − 10) = 490.
                    wk_sql &= ",H0063 =  " & If(odrHENY091("tb1_HCD") >= "001" And odrHENY091("tb1_HCD") <= "299", dec推定療養費_金額_外来 + dec推定療養費_金額_訪問看護 - dec推定療養費_金額_移送費 + (dec標準負担額差額_金額_食事 + dec標準負担額差額_金額_訪問看護 - dec標準負担額差額_金額_移送費), 0)

                    wk_sql &= ",H0073 =  " & H0071 - H0072 - H0074 - H0075

                    wk_sql &= ",H0077 =  " & H0077

                    wk_sql &= ",H0078 =  " & H0078

                    wk_sql &= ",H0081 =  " & Refer2("HENY09F12", "H3501", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0082 =  " & dec特定疾病療養費_金額_外来

                    wk_sql &= ",H0083 =  " & Refer2("HENY09F12", "H3503", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0084 =  " & Refer2("HENY09F12", "H3504", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0085 =  " & Refer2("HENY09F12", "H3505", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0087 =  " & dec特定疾病療養費_金額_移送費

                    wk_sql &= ",H0088 =  " & dec特定疾病療養費_金額_食事

                    wk_sql &= ",H0093 =  " & H0091 - H0092 - H0094 - H0095

                    wk_sql &= ",H0097 =  " & H0097

                    wk_sql &= ",H0098 =  " & H0098

                    wk_sql &= ",H0101 =  " & Refer2("HENY09F12", "H4501", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0102 =  " & dec移送費_金額_移送費

                    wk_sql &= ",H0103 =  " & Refer2("HENY09F12", "H4503", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0104 =  " & Refer2("HENY09F12", "H4504", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")
                    wk_sql &= ",H0105 =  " & Refer2("HENY09F12", "H4505", "NENDO = '" & odrHENY091("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odrHENY091("tb1_TCD") & " And " & "HCD" & " = " & odrHENY091("tb1_HCD"), "")

                    wk_sql &= ",H0107 =  " & dec移送費_金額_食事

                    wk_sql &= ",H0108 =  " & dec移送費_金額_訪問看護_補正後

                    wk_sql &= ",H0113 =  " & H0111 - H0112 - H0114 - H0115

                    wk_sql &= ",H0117 =  " & H0117

                    wk_sql &= ",H0118 =  " & H0118

                    wk_sql &= ",H0121 =  " & H0121

                    wk_sql &= ",H0122 =  " & H0122

                    ' This uses the same HCD 001–299 gate as H0063, combining H3502 − H3509 with
                    ' H4502 − H4509. Any other HCD writes 0.
                    wk_sql &= ",H0123 =  " & If(odrHENY091("tb1_HCD") >= "001" And odrHENY091("tb1_HCD") <= "299", dec特定疾病療養費_金額_外来 - dec特定疾病療養費_金額_食事 + (dec移送費_金額_移送費 - dec移送費_金額_訪問看護_補正後), 0)

                    wk_sql &= ",H0133 =  " & H0131 - H0132 - H0134 - H0135

                    wk_sql &= ",H0137 =  " & H0137

                    wk_sql &= ",H0138 =  " & H0138

                    wk_sql &= ",H0143 =  " & H0141 - H0142 - H0144 - H0145

                    wk_sql &= ",H0147 =  " & H0147

                    wk_sql &= ",H0148 =  " & H0148

                    wk_sql &= ",H0151 =  " & H0151

                    wk_sql &= ",H0152 =  " & H0152

                    wk_sql &= ",H0163 =  " & H0161 - H0162 - H0164 - H0165

                    wk_sql &= ",H0167 =  " & H0167

                    ' H0168 passes through the same 0-place Round call again on write. A stored
                    ' value carried over under a nonzero 入力フラグ09 is rounded here as well.
                    wk_sql &= ",H0168 =  " & _commonHelper.Round(H0168, 0, enmRoundType.ROUND_DOWN)

                    wk_sql &= ",H0173 =  " & H0171 - H0172 - H0174 - H0175

                    wk_sql &= ",H0177 =  " & H0177

                    wk_sql &= ",H0178 =  " & H0178

                    wk_sql &= ",H0181 =  " & H0181

                    wk_sql &= ",H0182 =  " & H0182

                    ' These grand totals are the same values used in the ratio below, so H0193
                    ' always agrees with the H0191 and H0192 written in this statement.
                    wk_sql &= ",H0191 =  " & H0191
                    wk_sql &= ",H0192 =  " & H0192
                    ' The ratio is guarded against division by zero: when H0191 is 0, H0193 is 0.
                    ' Example: H0191 = 2000 and H0192 = 1400 give 0.7000 at 4 places.
                    wk_sql &= ",H0193 =  " & _commonHelper.Round(If(H0191 <> 0, H0192 / H0191, 0D), 4, enmRoundType.ROUND_DOWN)

                    ' PKSEQ identifies the single row being rewritten. The other key columns are
                    ' not repeated in the UPDATE condition.
                    wk_sql += " where PKSEQ = " & odrHENY091("tb1_PKSEQ") & ";"
                    ' The update runs immediately for each row while the reader is still
                    ' positioned on it. Nothing is batched or held back until the loop ends.
                    _database.ExecuteSql(wk_sql)

                Loop

            End If

            ' This is reached only after every row has been read and updated, or immediately when
            ' no rows matched.
            H0801更 = True

            'Error Trap
        Catch ex As Exception

            ' The original exception is kept as InnerException. The method name is prefixed to the
            ' message so callers can tell which step failed.
            Throw New Exception("H0801更 " & ex.Message, ex)

        Finally

            'Close Reader
            If odrHENY091 IsNot Nothing Then
                ' This runs on success and on failure alike, releasing the reader whenever the
                ' query returned one.
                odrHENY091.Dispose()
            End If

        End Try

    End Function

End Class
