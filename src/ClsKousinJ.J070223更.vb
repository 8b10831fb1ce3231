' Recomputes the derived totals of the JISY08K7 rows with KBN '7223' for the current fiscal year
' and prefecture, and writes them back to each row. One SELECT picks the rows: either a single
' insurer or every insurer flagged in 保険者マスタ, depending on gikbn1. For each row the loop reads the
' stored inputs, pulls more figures from JISY08KF722 with Refer2, and looks up a reduction rate in
' 基礎率. The Refer2 calls use the row's NENDO, TCD, HCD and KBN as the key. The results go into one
' UPDATE per row, matched on PKSEQ, and that statement runs while the reader is still open. Any
' failure is rethrown with the method name prefixed, and the reader is disposed in Finally
' whenever one was obtained.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the insurer scope: 0 limits the update to the row of InsurerNumber, and 1
    ''' covers every insurer whose 保険者マスタ SEL is 1. The result is True whenever the method returns
    ''' normally, because every failure is rethrown rather than turned into False.
    ''' </summary>
    Public Function J070223更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever handed back a
        ' reader before disposing it.
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after the loop finishes. Since the Catch block always throws, this
        ' False can never actually be returned.
        Dim rtn As Boolean = False

        ' Every column is aliased with a tb1_ prefix, and the loop below reads values by those
        ' alias names. Renaming an alias here without changing the matching dr("...") lookup makes
        ' that lookup fail at run time.
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ" '項番
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO" '年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI" '月
        strSQL = strSQL & ",tb1.TCD as tb1_TCD" '統一個人コード
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者コード
        strSQL = strSQL & ",tb1.DIV as tb1_DIV" '区分
        strSQL = strSQL & ",tb1.KBN as tb1_KBN" '表示対象作成区分
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY" '同一性チェックキー
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001" '前年 率
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011" '前年 月末被保険者数[被保険者]被保険者数 (8)
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012" '前年 当月中の増減[被保険者]被保険者数 (3)
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013" '前年 年間平均[被保険者]被保険者数 (10)
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015" '前年 月末被保険者数[被保険者]70歳～74歳 (8)
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016" '前年 当月中の増減[被保険者]70歳～74歳 (3)
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017" '前年 年間平均[被保険者]70歳～74歳 (10)
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018" '前年 年間平均[被保険者]削減対象者数 (10)
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019" '前年 年間平均[被保険者]標準賞与の平均額 (10)
        strSQL = strSQL & ",tb1.J0021 as tb1_J0021" '前年 療養の給付及び食事療養[保険給付費]歯科診療　医療費（10）
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022" '前年 療養の給付及び食事療養[保険給付費]歯科診療　一部負担金（1）
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023" '前年 療養の給付及び食事療養[保険給付費]歯科診療　現物給付額（7）
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025" '前年 療養の給付及び食事療養[保険給付費]療養費　医療費（10）
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026" '前年 療養の給付及び食事療養[保険給付費]療養費　一部負担金（1）
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027" '前年 療養の給付及び食事療養[保険給付費]療養費　現物給付額（7）
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028" '前年 療養の給付及び食事療養[保険給付費]件数　(12)
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029" '前年 療養の給付及び食事療養[保険給付費]日数　(12)
        strSQL = strSQL & ",tb1.J0031 as tb1_J0031" '前年 入院[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032" '前年 入院[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035" '前年 入院[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036" '前年 入院[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037" '前年 入院[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038" '前年 入院[保険給付費]日数（12）
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039" '前年 入院[保険給付費]定額 (13)
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041" '前年 入院時食事療養標準負担額[保険給付費]医療費 (1)
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042" '前年 入院時食事療養標準負担額[保険給付費]一部負担 (7)
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043" '前年 入院時食事療養標準負担額[保険給付費]現物給付 (6)
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045" '前年 入院時食事療養標準負担額[保険給付費]「90」
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046" '前年 入院時食事療養標準負担額[保険給付費]「90」現物給付(7)
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047" '前年 入院時食事療養標準負担額[保険給付費]「90」(6)
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048" '前年 [再掲]医療分[保険給付費]一部負担(16)
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049" '前年 [再掲]医療分[保険給付費]現物給付(17)
        strSQL = strSQL & ",tb1.J0051 as tb1_J0051" '前年 入院外[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052" '前年 入院外[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"
        strSQL = strSQL & ",tb1.J0055 as tb1_J0055" '前年 入院外[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0056 as tb1_J0056" '前年 入院外[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0057 as tb1_J0057" '前年 入院外[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0058 as tb1_J0058" '前年 入院外[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0059 as tb1_J0059" '前年 入院外[保険給付費]定額 (11)
        strSQL = strSQL & ",tb1.J0061 as tb1_J0061" '前年 食事療養標準負担額[保険給付費]医療費 (1)
        strSQL = strSQL & ",tb1.J0062 as tb1_J0062" '前年 食事療養標準負担額[保険給付費]一部負担 (7)
        strSQL = strSQL & ",tb1.J0063 as tb1_J0063" '前年 食事療養標準負担額[保険給付費]現物給付 (6)
        strSQL = strSQL & ",tb1.J0071 as tb1_J0071" '前年 入院分[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0072 as tb1_J0072" '前年 入院分[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0073 as tb1_J0073" '前年 入院分[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0075 as tb1_J0075" '前年 入院分[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0076 as tb1_J0076" '前年 入院分[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0078 as tb1_J0078" '前年 入院分[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0079 as tb1_J0079" '前年 入院分[保険給付費]定額 (11)
        strSQL = strSQL & ",tb1.J0081 as tb1_J0081" '前年 [再掲]医療分[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0082 as tb1_J0082" '前年 [再掲]医療分[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0083 as tb1_J0083" '前年 [再掲]医療分[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0085 as tb1_J0085" '前年 [再掲]医療分[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0086 as tb1_J0086" '前年 [再掲]医療分[保険給付費]件数 (7)
        strSQL = strSQL & ",tb1.J0088 as tb1_J0088" '前年 [再掲]１件あたり医療費（額）[保険給付費]入院17
        strSQL = strSQL & ",tb1.J0089 as tb1_J0089" '前年 [再掲]１件あたり医療費（額）[保険給付費]入院 18
        strSQL = strSQL & ",tb1.J0091 as tb1_J0091" '前年 食事療養（再掲）[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0092 as tb1_J0092" '前年 食事療養（再掲）[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0093 as tb1_J0093" '前年 食事療養（再掲）[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0095 as tb1_J0095" '前年 食事療養（再掲）[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0096 as tb1_J0096" '前年 食事療養（再掲）[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0098 as tb1_J0098" '前年 食事療養（再掲）[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0099 as tb1_J0099" '前年 食事療養（再掲）[保険給付費]定額 (13)
        strSQL = strSQL & ",tb1.J0101 as tb1_J0101" '前年 [再掲]1件あたり食品療養[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0102 as tb1_J0102" '前年 [再掲]1件あたり食品療養[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0103 as tb1_J0103" '前年 [再掲]1件あたり食品療養[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0105 as tb1_J0105" '前年 [再掲]1件あたり食品療養[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0106 as tb1_J0106" '前年 [再掲]1件あたり食品療養[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0108 as tb1_J0108" '前年 [再掲]1件あたり食品療養[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0109 as tb1_J0109" '前年 [再掲]1件あたり食品療養[保険給付費]定額 (13)
        strSQL = strSQL & ",tb1.J0111 as tb1_J0111" '前年 [再掲]1件あたり標準負担[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0112 as tb1_J0112" '前年 [再掲]1件あたり標準負担[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0113 as tb1_J0113" '前年 [再掲]1件あたり標準負担[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0115 as tb1_J0115" '前年 [再掲]1件あたり標準負担[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0116 as tb1_J0116" '前年 [再掲]1件あたり標準負担[保険給付費]件数 (7)
        strSQL = strSQL & ",tb1.J0118 as tb1_J0118" '前年 [再掲]1件あたり標準負担[保険給付費]入院外 (16)
        strSQL = strSQL & ",tb1.J0119 as tb1_J0119" '前年 [再掲]1件あたり標準負担[保険給付費]入院外 (17)
        strSQL = strSQL & ",tb1.J0121 as tb1_J0121" '前年 [再掲]1件あたり標準負担[保険給付費]食事療養 (16)
        strSQL = strSQL & ",tb1.J0122 as tb1_J0122" '前年 [再掲]1件あたり標準負担[保険給付費]食事療養 (17)
        strSQL = strSQL & ",tb1.J0123 as tb1_J0123" '前年 被扶養者[保険給付費]食事療養 (21)
        strSQL = strSQL & ",tb1.J0131 as tb1_J0131" '前年 訪問看護[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0132 as tb1_J0132" '前年 訪問看護[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0133 as tb1_J0133" '前年 訪問看護[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135" '前年 訪問看護[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136" '前年 訪問看護[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137" '前年 訪問看護[保険給付費]公費(1)
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138" '前年 訪問看護[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139" '前年 訪問看護[保険給付費]定額 (13)
        strSQL = strSQL & ",tb1.J0141 as tb1_J0141" '前年 再掲療養費等[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142" '前年 再掲療養費等[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143" '前年 再掲療養費等[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0145 as tb1_J0145" '前年 再掲療養費等[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0146 as tb1_J0146" '前年 再掲療養費等[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0147 as tb1_J0147" '前年 再掲療養費等[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0148 as tb1_J0148" '前年 再掲療養費等[保険給付費]定額 (13)
        strSQL = strSQL & ",tb1.J0149 as tb1_J0149" '前年 移送費[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0151 as tb1_J0151" '前年 特別療養費[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0152 as tb1_J0152" '前年 特別療養費[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161" '前年 再掲（再)特別療養費[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0162 as tb1_J0162" '前年 再掲（再)特別療養費[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0163 as tb1_J0163" '前年 再掲（再)特別療養費[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0165 as tb1_J0165" '前年 再掲（再)特別療養費[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0166 as tb1_J0166" '前年 再掲（再)特別療養費[保険給付費]件数 (7)
        strSQL = strSQL & ",tb1.J0167 as tb1_J0167" '前年 再掲（再)特別療[保険給付費]被扶養者(1)
        strSQL = strSQL & ",tb1.J0168 as tb1_J0168" '前年 再掲（再)特別療養費[保険給付費]入院外+訪看療+補装具(13)
        strSQL = strSQL & ",tb1.J0169 as tb1_J0169" '前年 再掲（再)特別療養費[保険給付費]入院外+訪看療+補装具(15)
        strSQL = strSQL & ",tb1.J0171 as tb1_J0171" '前年 補装具[保険給付費]医療費 (10)
        strSQL = strSQL & ",tb1.J0172 as tb1_J0172" '前年 補装具[保険給付費]一部負担 (1)
        strSQL = strSQL & ",tb1.J0173 as tb1_J0173" '前年 補装具[保険給付費]現物給付 (7)
        strSQL = strSQL & ",tb1.J0175 as tb1_J0175" '前年 補装具[保険給付費]件数 (6)
        strSQL = strSQL & ",tb1.J0176 as tb1_J0176" '前年 補装具[保険給付費]日数 (7)
        strSQL = strSQL & ",tb1.J0177 as tb1_J0177" '前年 補装具[保険給付費]公費(1)
        strSQL = strSQL & ",tb1.J0178 as tb1_J0178" '前年 補装具[保険給付費]日数 (12)
        strSQL = strSQL & ",tb1.J0179 as tb1_J0179" '前年 補装具[保険給付費]定額 (13)
        strSQL = strSQL & ",tb1.J0181 as tb1_J0181" '前年 その他[保険給付費]件数 (12)
        strSQL = strSQL & ",tb1.J0182 as tb1_J0182" '前年 その他[保険給付費]件数 (13)
        strSQL = strSQL & ",tb1.J0191 as tb1_J0191" '前年 支給件数総数[件数][保険給付費]件数 (11)
        strSQL = strSQL & ",tb1.J0192 as tb1_J0192" '前年 支給件数総数[件数][保険給付費]件数 (36)
        strSQL = strSQL & ",tb1.J0193 as tb1_J0193" '前年 支給件数総数[件数][保険給付費]件数 (27)
        strSQL = strSQL & " from JISY08K7 as tb1"

        ' FiscalYear is compared as a quoted string literal, while PrefectureNumber and
        ' InsurerNumber below are inserted as bare numbers. The column types must accept these
        ' forms.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal, so the database sees conditions such as "0
        ' = 0" or "1 = 1". With 0, only the row whose HCD equals InsurerNumber qualifies. With 1,
        ' a row qualifies when the 保険者マスタ row for the same TCD and HCD has SEL = 1. Any other
        ' value matches neither branch, so no rows are selected and the method returns True
        ' without updating anything.
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " and   " & gikbn1.ToString & " = 0)" &
                                " or " &
                                "( (select SEL from 保険者マスタ where " &
                                " TCD = tb1.TCD " &
                                " and  HCD = tb1.HCD)  = 1 " &
                                " and   " & gikbn1.ToString & "= 1))"

        ' This range applies on top of the insurer condition. With gikbn1 = 0 and an InsurerNumber
        ' outside 300 to 887, nothing is selected.
        strSQL = strSQL & " and  tb1.HCD between 300 and 887 "
        ' Only rows whose display-target code is '7223' are recalculated. The UPDATE later targets
        ' each selected row by PKSEQ alone, so rows with other KBN values are never touched.
        strSQL = strSQL & " and  tb1.KBN = '7223' " '合計
        Try
            ' ExecuteSql2 returns an open reader. The UPDATE statements below go through the same
            ' _database object while this reader is still being iterated.
            dr = _database.ExecuteSql2(strSQL)
            ' When the SELECT finds nothing, the loop is skipped and the method still reports
            ' success.
            If dr.HasRows = True Then
                While dr.Read = True
                    ' With Option Strict Off, the NENDO value is converted implicitly to Date.
                    ' This Date is used only in the 基礎率 lookup; the JISY08KF722 lookups
                    ' concatenate the raw dr("tb1_NENDO") value instead. A value that cannot
                    ' convert raises an exception, which the Catch block wraps.
                    Dim w_NENDO As Date = dr("tb1_NENDO")
                    ' The KBN read back here is always '7223' because of the WHERE clause. It
                    ' forms the last part of every JISY08KF722 key below.
                    Dim w_KBN As String = dr("tb1_KBN")

                    ' Each dr(...) value is converted implicitly to Decimal. A DBNull in any of
                    ' these columns cannot convert and throws, which aborts the whole run at this
                    ' row.
                    Dim w_J0011 As Decimal = dr("tb1_J0011")
                    Dim w_J0012 As Decimal = dr("tb1_J0012")
                    Dim w_J0015 As Decimal = dr("tb1_J0015")
                    Dim w_J0016 As Decimal = dr("tb1_J0016")
                    Dim w_J0017 As Decimal = dr("tb1_J0017")

                    ' J1508 and J1509 from JISY08KF722 are fetched once into locals because each
                    ' is used twice: it feeds the J0061/J0062 sums and is also written to
                    ' J0028/J0029. Each Refer2 call builds its own condition string from NENDO,
                    ' TCD, HCD and KBN, so each is a separate lookup.
                    Dim wJ1508 As Decimal = Refer2("JISY08KF722", "J1508", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    Dim wJ1509 As Decimal = Refer2("JISY08KF722", "J1509", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")

                    ' These inputs feed J0033, J0038 and J0039: J0033 is J0031 minus J0032, J0035
                    ' and J0036; J0038 is J0031 minus J0035; and J0037 is added to the 90 percent
                    ' share in J0039.
                    Dim w_J0031 As Decimal = dr("tb1_J0031")
                    Dim w_J0032 As Decimal = dr("tb1_J0032")
                    Dim w_J0035 As Decimal = dr("tb1_J0035")
                    Dim w_J0036 As Decimal = dr("tb1_J0036")
                    Dim w_J0037 As Decimal = dr("tb1_J0037")

                    ' The J2508 and J2509 lookups follow the same pattern as J1508/J1509. They are
                    ' added into J0061/J0062 and stored as J0048/J0049.
                    Dim wJ2508 As Decimal = Refer2("JISY08KF722", "J2508", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    Dim wJ2509 As Decimal = Refer2("JISY08KF722", "J2509", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")

                    ' Source values for J0053, J0058 and J0059, which are built the same way as
                    ' the J0031 group.
                    Dim w_J0051 As Decimal = dr("tb1_J0051")
                    Dim w_J0052 As Decimal = dr("tb1_J0052")
                    Dim w_J0055 As Decimal = dr("tb1_J0055")
                    Dim w_J0056 As Decimal = dr("tb1_J0056")
                    Dim w_J0057 As Decimal = dr("tb1_J0057")

                    ' Source values for J0073, J0078 and J0079. J0079 takes J0072 as it stands,
                    ' without any 90 percent factor.
                    Dim w_J0071 As Decimal = dr("tb1_J0071")
                    Dim w_J0072 As Decimal = dr("tb1_J0072")
                    Dim w_J0075 As Decimal = dr("tb1_J0075")
                    Dim w_J0076 As Decimal = dr("tb1_J0076")

                    ' J3508 and J3509 feed the J0121/J0122 sums and are also written to
                    ' J0088/J0089.
                    Dim wJ3508 As Decimal = Refer2("JISY08KF722", "J3508", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    Dim wJ3509 As Decimal = Refer2("JISY08KF722", "J3509", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")

                    ' Source values for J0093, J0098 and J0099. J0099 is a straight copy of J0092.
                    Dim w_J0091 As Decimal = dr("tb1_J0091")
                    Dim w_J0092 As Decimal = dr("tb1_J0092")
                    Dim w_J0095 As Decimal = dr("tb1_J0095")
                    Dim w_J0096 As Decimal = dr("tb1_J0096")

                    ' J4508 and J4509 feed J0121/J0122 and are stored as J0108/J0109.
                    Dim wJ4508 As Decimal = Refer2("JISY08KF722", "J4508", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    Dim wJ4509 As Decimal = Refer2("JISY08KF722", "J4509", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")

                    ' Source values for J0113, J0118 and J0119. J0119 copies J0112.
                    Dim w_J0111 As Decimal = dr("tb1_J0111")
                    Dim w_J0112 As Decimal = dr("tb1_J0112")
                    Dim w_J0115 As Decimal = dr("tb1_J0115")
                    Dim w_J0116 As Decimal = dr("tb1_J0116")

                    ' Source values for J0133, J0138 and J0139. J0139 is the one figure here that
                    ' uses both the 90 percent share and the reduction rate.
                    Dim w_J0131 As Decimal = dr("tb1_J0131")
                    Dim w_J0132 As Decimal = dr("tb1_J0132")
                    Dim w_J0135 As Decimal = dr("tb1_J0135")
                    Dim w_J0136 As Decimal = dr("tb1_J0136")

                    ' Source values for J0143, J0148 and J0149. J0149 adds J0142 and J0147 with no
                    ' rounding.
                    Dim w_J0141 As Decimal = dr("tb1_J0141")
                    Dim w_J0142 As Decimal = dr("tb1_J0142")
                    Dim w_J0145 As Decimal = dr("tb1_J0145")
                    Dim w_J0146 As Decimal = dr("tb1_J0146")
                    Dim w_J0147 As Decimal = dr("tb1_J0147")

                    ' Source values for J0163, J0168 and J0169. J0169 multiplies J0168 by 0.9 plus
                    ' the reduction rate.
                    Dim w_J0161 As Decimal = dr("tb1_J0161")
                    Dim w_J0162 As Decimal = dr("tb1_J0162")
                    Dim w_J0165 As Decimal = dr("tb1_J0165")
                    Dim w_J0166 As Decimal = dr("tb1_J0166")

                    ' Source values for J0173, J0178 and J0179. J0179 adds J0172 and J0177.
                    Dim w_J0171 As Decimal = dr("tb1_J0171")
                    Dim w_J0172 As Decimal = dr("tb1_J0172")
                    Dim w_J0175 As Decimal = dr("tb1_J0175")
                    Dim w_J0176 As Decimal = dr("tb1_J0176")
                    Dim w_J0177 As Decimal = dr("tb1_J0177")

                    'J1006減額率 = ROUND(基礎率(R=8,K=13),8)
                    Dim wJ1006減額率 As Decimal = DecimalRounder.Round(Refer2("基礎率", "率", "年度 = '" & w_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    'J1007 = J0011-J0015
                    Dim w_J0018 As Decimal = w_J0011 - w_J0015
                    'J1008 = J0012+J0017
                    Dim w_J0019 As Decimal = w_J0012 + w_J0017
                    'J2007 = J0031-J0035
                    Dim w_J0038 As Decimal = w_J0031 - w_J0035
                    'J2008 = ROUND(J2007*0.9,0)+J0037
                    Dim w_J0039 As Decimal = DecimalRounder.Round(w_J0038 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + w_J0037
                    'J3007 = J0051-J0055
                    Dim w_J0058 As Decimal = w_J0051 - w_J0055
                    'J3008 = ROUND(J3007*0.9,0)+J0057
                    Dim w_J0059 As Decimal = DecimalRounder.Round(w_J0058 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + w_J0057
                    'J0061 = J0018+J0028+J0038+J0048+J0058
                    Dim w_J0061 As Decimal = w_J0018 + wJ1508 + w_J0038 + wJ2508 + w_J0058
                    'J0062 = J0019+J0029+J0039+J0049+J0059
                    Dim w_J0062 As Decimal = w_J0019 + wJ1509 + w_J0039 + wJ2509 + w_J0059
                    'J4006 = J0071-J0075
                    Dim w_J0078 As Decimal = w_J0071 - w_J0075
                    'J4007 = J0072
                    Dim w_J0079 As Decimal = w_J0072
                    'J412 = J0091-J0095
                    Dim w_J0098 As Decimal = w_J0091 - w_J0095
                    'J4013 = J0092
                    Dim w_J0099 As Decimal = w_J0092
                    'J512 = J0111-J0115
                    Dim w_J0118 As Decimal = w_J0111 - w_J0115
                    'J5013 = J0112
                    Dim w_J0119 As Decimal = w_J0112
                    'J0121 = J0078+J0088+J0098+J0108+J0118
                    Dim w_J0121 As Decimal = w_J0078 + wJ3508 + w_J0098 + wJ4508 + w_J0118
                    'J0122 = J0079+J0089+J0099+J0109+J0119
                    Dim w_J0122 As Decimal = w_J0079 + wJ3509 + w_J0099 + wJ4509 + w_J0119
                    'J6007 = J0131-J0135
                    Dim w_J0138 As Decimal = w_J0131 - w_J0135
                    'J6008 = ROUND(J6007*0.9,0)+ROUND(J6007*J1006減額率,0)
                    Dim w_J0139 As Decimal = DecimalRounder.Round(w_J0138 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + DecimalRounder.Round(w_J0138 * wJ1006減額率, 0, enmRoundType.ROUND_DOWN)
                    'J7007 = J0141-J0145
                    Dim w_J0148 As Decimal = w_J0141 - w_J0145
                    'J7008 = J0142+J0147
                    Dim w_J0149 As Decimal = w_J0142 + w_J0147
                    'J0151 = J0138+J0148
                    Dim w_J0151 As Decimal = w_J0138 + w_J0148
                    'J0152 = J0139+J0149
                    Dim w_J0152 As Decimal = w_J0139 + w_J0149
                    'J8007 = J0161-J0165
                    Dim w_J0168 As Decimal = w_J0161 - w_J0165
                    'J8008 = ROUND(J8007*(0.9+J1006減額率),0)
                    Dim w_J0169 As Decimal = DecimalRounder.Round(w_J0168 * (0.9 + wJ1006減額率), 0, enmRoundType.ROUND_DOWN)
                    'J9007 = J0171-J0175
                    Dim w_J0178 As Decimal = w_J0171 - w_J0175
                    'J9008 = J0172+J0177
                    Dim w_J0179 As Decimal = w_J0172 + w_J0177
                    'J0181 = J0168+J0178
                    Dim w_J0181 As Decimal = w_J0168 + w_J0178
                    'J0182 = J0169+J0179
                    Dim w_J0182 As Decimal = w_J0169 + w_J0179
                    'J0191 = J0061+J0121+J0151+J0181
                    Dim w_J0191 As Decimal = w_J0061 + w_J0121 + w_J0151 + w_J0181
                    'J0192 = J0062+J0122+J0152+J0182
                    Dim w_J0192 As Decimal = w_J0062 + w_J0122 + w_J0152 + w_J0182

                    ' strSQL is reused for each row's UPDATE text; the SELECT has already run, so
                    ' overwriting it here is harmless. All derived values are computed before the
                    ' statement is assembled, because the later sums (J0061, J0121, J0151, J0181,
                    ' J0191) depend on the earlier ones. Reordering those calculations would read
                    ' values that have not been computed yet.
                    strSQL = "UPDATE JISY08K7 SET "
                    ' The rate is 率 from 基礎率 where 区分コード is 13 and 年度 matches the row's year,
                    ' rounded to 8 places with ROUND_OFF. It is written here and also used in
                    ' J0139 and J0169. The Decimal is turned into text by plain string
                    ' concatenation.
                    strSQL = strSQL & " J0001 =  " & wJ1006減額率
                    ' In VB, & binds more loosely than -, so the subtraction is evaluated before
                    ' it is concatenated. For example, J0011 = 100, J0012 = 3, J0015 = 20 and
                    ' J0016 = 1 give J0013 = 76.
                    strSQL = strSQL & ",J0013 =  " & w_J0011 - w_J0012 - w_J0015 - w_J0016
                    ' J0018 is J0011 minus J0015, and J0019 below is J0012 plus J0017. Both also
                    ' start the J0061/J0062 sums.
                    strSQL = strSQL & ",J0018 =  " & w_J0018
                    strSQL = strSQL & ",J0019 =  " & w_J0019
                    ' J0021 to J0027 are copied directly from J1501 to J1506 of the matching
                    ' JISY08KF722 row. These values are used nowhere else, so they are looked up
                    ' inline rather than stored in locals.
                    strSQL = strSQL & ",J0021 =  " & Refer2("JISY08KF722", "J1501", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0022 =  " & Refer2("JISY08KF722", "J1502", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0023 =  " & Refer2("JISY08KF722", "J1503", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0025 =  " & Refer2("JISY08KF722", "J1504", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0026 =  " & Refer2("JISY08KF722", "J1505", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0027 =  " & Refer2("JISY08KF722", "J1506", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    ' These are the same J1508/J1509 values that were already added into J0061 and
                    ' J0062.
                    strSQL = strSQL & ",J0028 =  " & wJ1508
                    strSQL = strSQL & ",J0029 =  " & wJ1509
                    ' J0033 is J0031 less J0032, J0035 and J0036. For example, 1000 - 50 - 150 -
                    ' 10 = 790.
                    strSQL = strSQL & ",J0033 =  " & w_J0031 - w_J0032 - w_J0035 - w_J0036
                    strSQL = strSQL & ",J0038 =  " & w_J0038
                    ' J0039 is J0038 times 9/10, rounded to 0 places with ROUND_DOWN, plus J0037.
                    ' Decimal times and divided by Integer stays in Decimal. For example, J0031 =
                    ' 1000 and J0035 = 150 give J0038 = 850; 850 * 9 / 10 = 765, and adding J0037
                    ' = 20 gives 785.
                    strSQL = strSQL & ",J0039 =  " & w_J0039
                    ' J0041 to J0047 are copied from J2501 to J2506 of the same JISY08KF722 row.
                    strSQL = strSQL & ",J0041 =  " & Refer2("JISY08KF722", "J2501", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0042 =  " & Refer2("JISY08KF722", "J2502", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0043 =  " & Refer2("JISY08KF722", "J2503", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0045 =  " & Refer2("JISY08KF722", "J2504", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0046 =  " & Refer2("JISY08KF722", "J2505", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0047 =  " & Refer2("JISY08KF722", "J2506", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0048 =  " & wJ2508
                    strSQL = strSQL & ",J0049 =  " & wJ2509
                    ' Same pattern as J0033: J0053 is J0051 minus J0052, J0055 and J0056.
                    strSQL = strSQL & ",J0053 =  " & w_J0051 - w_J0052 - w_J0055 - w_J0056
                    strSQL = strSQL & ",J0058 =  " & w_J0058
                    ' J0059 is J0058 (J0051 - J0055) times 9/10 with ROUND_DOWN, plus J0057, just
                    ' like J0039.
                    strSQL = strSQL & ",J0059 =  " & w_J0059
                    ' J0061 is the sum J0018 + J1508 + J0038 + J2508 + J0058. For example, 40 + 5
                    ' + 850 + 10 + 300 = 1205. J0062 below sums J0019, J1509, J0039, J2509 and
                    ' J0059 the same way.
                    strSQL = strSQL & ",J0061 =  " & w_J0061
                    strSQL = strSQL & ",J0062 =  " & w_J0062
                    ' J0063 is always reset to zero for these rows, whatever it held before.
                    strSQL = strSQL & ",J0063 =  " & 0
                    ' J0073 is J0071 less J0072, J0075 and J0076.
                    strSQL = strSQL & ",J0073 =  " & w_J0071 - w_J0072 - w_J0075 - w_J0076
                    ' J0078 is J0071 minus J0075, and J0079 is J0072 as it stands.
                    strSQL = strSQL & ",J0078 =  " & w_J0078
                    strSQL = strSQL & ",J0079 =  " & w_J0079
                    ' J0081 to J0086 are copied from J3501 to J3505 of the matching JISY08KF722
                    ' row.
                    strSQL = strSQL & ",J0081 =  " & Refer2("JISY08KF722", "J3501", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0082 =  " & Refer2("JISY08KF722", "J3502", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0083 =  " & Refer2("JISY08KF722", "J3503", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0085 =  " & Refer2("JISY08KF722", "J3504", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0086 =  " & Refer2("JISY08KF722", "J3505", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0088 =  " & wJ3508
                    strSQL = strSQL & ",J0089 =  " & wJ3509
                    ' J0093 is J0091 less J0092, J0095 and J0096. J0098 is J0091 minus J0095, and
                    ' J0099 copies J0092.
                    strSQL = strSQL & ",J0093 =  " & w_J0091 - w_J0092 - w_J0095 - w_J0096
                    strSQL = strSQL & ",J0098 =  " & w_J0098
                    strSQL = strSQL & ",J0099 =  " & w_J0099
                    ' J0101 to J0106 are copied from J4501 to J4505 of the matching JISY08KF722
                    ' row.
                    strSQL = strSQL & ",J0101 =  " & Refer2("JISY08KF722", "J4501", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0102 =  " & Refer2("JISY08KF722", "J4502", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0103 =  " & Refer2("JISY08KF722", "J4503", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0105 =  " & Refer2("JISY08KF722", "J4504", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0106 =  " & Refer2("JISY08KF722", "J4505", "NENDO = '" & dr("tb1_NENDO") & "' And " &
                                                                           "TCD" & " = " & dr("tb1_TCD") & " And " &
                                                                           "HCD" & " = " & dr("tb1_HCD") & " And " &
                                                                           "KBN" & " = '" & w_KBN & "'", "")
                    strSQL = strSQL & ",J0108 =  " & wJ4508
                    strSQL = strSQL & ",J0109 =  " & wJ4509
                    ' J0113 is J0111 less J0112, J0115 and J0116. J0118 is J0111 minus J0115, and
                    ' J0119 copies J0112.
                    strSQL = strSQL & ",J0113 =  " & w_J0111 - w_J0112 - w_J0115 - w_J0116
                    strSQL = strSQL & ",J0118 =  " & w_J0118
                    strSQL = strSQL & ",J0119 =  " & w_J0119
                    ' J0121 sums J0078, J3508, J0098, J4508 and J0118. J0122 sums J0079, J3509,
                    ' J0099, J4509 and J0119. Both are later added into J0191 and J0192.
                    strSQL = strSQL & ",J0121 =  " & w_J0121
                    strSQL = strSQL & ",J0122 =  " & w_J0122
                    ' J0123 is always reset to zero for these rows.
                    strSQL = strSQL & ",J0123 =  " & 0
                    strSQL = strSQL & ",J0133 =  " & w_J0131 - w_J0132 - w_J0135 - w_J0136
                    strSQL = strSQL & ",J0138 =  " & w_J0138
                    ' J0139 is the sum of two separately rounded parts of J0138: J0138 times 9/10,
                    ' and J0138 times the reduction rate, each rounded to 0 places with
                    ' ROUND_DOWN. For example, J0138 = 900 with a rate of 0.05 gives 810 + 45 =
                    ' 855.
                    strSQL = strSQL & ",J0139 =  " & w_J0139
                    ' J0143 is J0141 less J0142, J0145 and J0146. J0148 is J0141 minus J0145, and
                    ' J0149 is J0142 plus J0147.
                    strSQL = strSQL & ",J0143 =  " & w_J0141 - w_J0142 - w_J0145 - w_J0146
                    strSQL = strSQL & ",J0148 =  " & w_J0148
                    strSQL = strSQL & ",J0149 =  " & w_J0149
                    ' J0151 is J0138 plus J0148, and J0152 is J0139 plus J0149. Both feed the
                    ' totals in J0191 and J0192.
                    strSQL = strSQL & ",J0151 =  " & w_J0151
                    strSQL = strSQL & ",J0152 =  " & w_J0152
                    ' J0163 is J0161 less J0162, J0165 and J0166.
                    strSQL = strSQL & ",J0163 =  " & w_J0161 - w_J0162 - w_J0165 - w_J0166
                    strSQL = strSQL & ",J0168 =  " & w_J0168
                    ' Unlike J0139, J0169 is rounded once: J0168 times (0.9 plus the rate), with
                    ' ROUND_DOWN to 0 places. Because 0.9 is a Double literal, this product is
                    ' computed in Double. For example, J0168 = 1000 with a rate of 0.05 gives 950.
                    strSQL = strSQL & ",J0169 =  " & w_J0169
                    ' J0173 is J0171 less J0172, J0175 and J0176. J0178 is J0171 minus J0175, and
                    ' J0179 is J0172 plus J0177.
                    strSQL = strSQL & ",J0173 =  " & w_J0171 - w_J0172 - w_J0175 - w_J0176
                    strSQL = strSQL & ",J0178 =  " & w_J0178
                    strSQL = strSQL & ",J0179 =  " & w_J0179
                    ' J0181 is J0168 plus J0178, and J0182 is J0169 plus J0179.
                    strSQL = strSQL & ",J0181 =  " & w_J0181
                    strSQL = strSQL & ",J0182 =  " & w_J0182
                    ' J0191 is J0061 + J0121 + J0151 + J0181, and J0192 is J0062 + J0122 + J0152 +
                    ' J0182. They are the grand totals, and J0193 is derived from them.
                    strSQL = strSQL & ",J0191 =  " & w_J0191
                    strSQL = strSQL & ",J0192 =  " & w_J0192
                    ' J0193 is J0192 divided by J0191, rounded to 8 places with ROUND_OFF. A zero
                    ' J0191 yields 0 instead of a division by zero. For example, 1234 / 1000
                    ' stores 1.234.
                    strSQL = strSQL & ",J0193 =  " & If(w_J0191 = 0, 0, DecimalRounder.Round(w_J0192 / w_J0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ is concatenated unquoted, so each statement updates only the row just
                    ' read. The earlier WHERE filters are not repeated here.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One statement runs per row, inside the loop. If a later row throws, the
                    ' UPDATE statements for earlier rows have already been issued through
                    ' _database.
                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' Reached after every selected row has been updated, or at once when nothing matched.
            rtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. Callers therefore get an exception, never a False result.
            Throw New Exception("J070223更 " & ex.Message, ex)
        Finally
            ' Disposes the reader both on success and after a failure in the loop. When
            ' ExecuteSql2 itself throws, dr is still Nothing and nothing is disposed.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' Only reachable when rtn has been set to True.
        Return (rtn)

    End Function

End Class
