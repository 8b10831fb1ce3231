' Recalculates the derived columns of the JISY08K7 rows for one fiscal year and prefecture number
' that carry the code '7321' in KBN. It then writes the results back to the same rows. gikbn1
' chooses the scope: one insurer, or every insurer flagged in 保険者マスタ. For each row the loop reads
' counts from the row itself and further counts from JISY08KF732 through Refer2, using the row's
' NENDO/TCD/HCD/KBN as the key. It also fetches one rate from 基礎率 and works out differences, 80%
' amounts, rate-adjusted amounts and grand totals. These go into one UPDATE per row, keyed on
' PKSEQ. The class members FiscalYear, PrefectureNumber, InsurerNumber, _database and _common are
' shared inputs. Option Strict Off lets the reader's Object values be assigned straight to Date,
' String and Decimal variables.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "「特定健診-事業概況報告（JISY08K7）」の更新"
    '------------------------------------------------------------------------------------------
    '   機能：「特定健診-事業概況報告（JISY08K7）」の更新
    '   引数：
    '   戻値：True:成功、False:失敗
    '   備考：
    '------------------------------------------------------------------------------------------
    Public Function J070321更(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it; if the SELECT itself throws, nothing is disposed.
        Dim OdrData As OdbcDataReader = Nothing
        ' Rebuilt from "UPDATE JISY08K7 SET " on every row, so no text carries over from the
        ' previous record.
        Dim updStr As String           'UPDATE文

        'SQL文の作成
        Dim strSQL As String
        ' Every selected column is aliased with a tb1_ prefix, and the loop reads values by those
        ' alias names, so renaming an alias here means changing the matching OdrData("tb1_...")
        ' key below or the read throws.
        strSQL = "select "                                          'SELECT
        ' PKSEQ is what the per-row UPDATE uses in its WHERE clause, so each update touches
        ' exactly the row currently being read.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"         '連番
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"         '年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"           '月
        ' TCD and HCD, together with NENDO and KBN, form the key used for every Refer2 lookup into
        ' JISY08KF732 inside the loop.
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"             '健保組合コード
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"             '保険者コード
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"             '危険度分散
        ' KBN is read back into Str1 and reused as the KBN key for the JISY08KF732 lookups; the
        ' WHERE clause below fixes it to '7321'.
        strSQL = strSQL & ",tb1.KBN as tb1_KBN"             '過年度分識別コード
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"       '突合キー
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"         '集計開始月
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"         '当年度-前期高齢
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"         '当年度-後期高齢
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"         '過年度-前期高齢
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"         '解散組合員数A
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"         '解散組合員数において被保険者数、被扶養者数に異動があった者A
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"         '特定健診等対象者数B
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"         '特定健診等対象者数（再掲）A-B
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"         '特定健診等対象者数（再掲）+
        strSQL = strSQL & ",tb1.J0021 as tb1_J0021"         '特定健診対象者数C
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022"         '特定健診受診者数
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023"         '特定健診受診者数（対象者数）
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025"         '支援対象者数
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026"         '保健指導完了者数
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027"         '健診結果がI及びII
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028"         '受診券請求件数【当年度・前期高齢】C+
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029"         '受診券請求件数【当年度・後期高齢】C++
        strSQL = strSQL & ",tb1.J0031 as tb1_J0031"         '過年度-後期高齢
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032"         '解散組合員数にかかる任継任継組合員　Ａ
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"         '特定健診等対象者数（再掲）Ａ
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035"         '任継組合員数Ｂ
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036"         '加入者数に異動があった任継組合員数Ｃ
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037"         '40歳以上64歳までのその他加入者数Ｄ
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038"         '特定健診等対象者数（再掲）Ａ-ＢＣ
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039"         '特定健診等対象者数（再掲）
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"         '特定健診対象者数（再掲）Ａ
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"         '特定健診（対象者数）（再掲）Ｂ
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043"         '特定健診（受診者数）（再掲）
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"         '支援対象者数（再掲）
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046"         '保健指導完了者数（再掲）
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047"         '健診結果がＩ及びII（再掲）
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048"         '受診券請求件数【前期高齢】（再掲）
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049"         '受診券請求件数【後期高齢】（再掲）
        strSQL = strSQL & ",tb1.J0051 as tb1_J0051"         '過年度-その他計
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052"         '過年度-40～64歳
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"         '過年度-その他
        strSQL = strSQL & ",tb1.J0055 as tb1_J0055"         '解散組合員数にかかる任継組合員数　Ａ
        strSQL = strSQL & ",tb1.J0056 as tb1_J0056"         '任継組合員数　　Ｂ
        strSQL = strSQL & ",tb1.J0057 as tb1_J0057"         '40歳以上64歳までのその他加入者数　Ｃ
        strSQL = strSQL & ",tb1.J0058 as tb1_J0058"         '特定健診等対象者数（再掲）
        strSQL = strSQL & ",tb1.J0059 as tb1_J0059"         '特定健診等対象者数（再掲）+
        strSQL = strSQL & ",tb1.J0061 as tb1_J0061"         '特定健診対象者数　A
        strSQL = strSQL & ",tb1.J0062 as tb1_J0062"         '特定健診等対象者数（対象者数）+
        strSQL = strSQL & ",tb1.J0063 as tb1_J0063"         '　　　　　　　　（受診者数）
        strSQL = strSQL & ",tb1.J0071 as tb1_J0071"         '事後重症化予防
        strSQL = strSQL & ",tb1.J0072 as tb1_J0072"         '　保健指導　対象者数　継続分
        strSQL = strSQL & ",tb1.J0073 as tb1_J0073"         '　　　　　　完了者数　終了分
        strSQL = strSQL & ",tb1.J0075 as tb1_J0075"         '受診勧奨対象者数
        strSQL = strSQL & ",tb1.J0076 as tb1_J0076"         '受診勧奨対象者のうち医療機関未受診者数
        strSQL = strSQL & ",tb1.J0078 as tb1_J0078"         '健診結果がＩ及びII
        strSQL = strSQL & ",tb1.J0079 as tb1_J0079"         '受診券請求件数【40～64歳】
        strSQL = strSQL & ",tb1.J0081 as tb1_J0081"         '当年度-40～64歳
        strSQL = strSQL & ",tb1.J0082 as tb1_J0082"         '　　　　　（内任継へ変更）
        strSQL = strSQL & ",tb1.J0083 as tb1_J0083"         '当年度-その他
        strSQL = strSQL & ",tb1.J0085 as tb1_J0085"         '　　　　　（内任継へ変更）
        strSQL = strSQL & ",tb1.J0086 as tb1_J0086"         '事後重症化予防
        strSQL = strSQL & ",tb1.J0088 as tb1_J0088"         '　保健指導　対象者数　継続分
        strSQL = strSQL & ",tb1.J0089 as tb1_J0089"         '　　　　　　完了者数　終了分
        strSQL = strSQL & ",tb1.J0091 as tb1_J0091"         '過年度-40～64歳
        strSQL = strSQL & ",tb1.J0092 as tb1_J0092"         '任継組合員数　　Ｂ
        strSQL = strSQL & ",tb1.J0093 as tb1_J0093"         '40歳以上64歳までのその他加入者数　Ｃ
        strSQL = strSQL & ",tb1.J0095 as tb1_J0095"         '過年度-その他
        strSQL = strSQL & ",tb1.J0096 as tb1_J0096"         '受診勧奨対象者数
        strSQL = strSQL & ",tb1.J0098 as tb1_J0098"         '特定健診対象者数（再掲）
        strSQL = strSQL & ",tb1.J0099 as tb1_J0099"         '特定健診等対象者数（対象者数）+
        strSQL = strSQL & ",tb1.J0101 as tb1_J0101"         '当年度-40～64歳
        strSQL = strSQL & ",tb1.J0102 as tb1_J0102"         '　　　　　　　（内任継へ変更）
        strSQL = strSQL & ",tb1.J0103 as tb1_J0103"         '当年度-その他
        strSQL = strSQL & ",tb1.J0105 as tb1_J0105"         '　　　　　　　（内任継へ変更）
        strSQL = strSQL & ",tb1.J0106 as tb1_J0106"         '受診券請求件数【40～64歳】
        strSQL = strSQL & ",tb1.J0108 as tb1_J0108"         '健診結果がＩ及びII
        strSQL = strSQL & ",tb1.J0109 as tb1_J0109"         '過年度-その他
        strSQL = strSQL & ",tb1.J0111 as tb1_J0111"         '　　　　　　その他計
        strSQL = strSQL & ",tb1.J0112 as tb1_J0112"         '　　　　　　40～64歳
        strSQL = strSQL & ",tb1.J0113 as tb1_J0113"         '　　　　　　その他
        strSQL = strSQL & ",tb1.J0115 as tb1_J0115"         '　　　　　　　受診勧奨対象者数
        strSQL = strSQL & ",tb1.J0116 as tb1_J0116"         '　　　　　　　受診勧奨対象者のうち医療機関未受診者数
        strSQL = strSQL & ",tb1.J0118 as tb1_J0118"         '　　　　　健診結果がＩ及びII
        strSQL = strSQL & ",tb1.J0119 as tb1_J0119"         '　　　　　　　　（内任継へ変更）
        strSQL = strSQL & ",tb1.J0121 as tb1_J0121"         '　　　　　その他
        strSQL = strSQL & ",tb1.J0122 as tb1_J0122"         '　　　　　　　　（内任継へ変更）
        strSQL = strSQL & ",tb1.J0123 as tb1_J0123"         '　　　　　受診券請求件数
        strSQL = strSQL & ",tb1.J0131 as tb1_J0131"         '計
        strSQL = strSQL & ",tb1.J0132 as tb1_J0132"         '　40～64歳
        strSQL = strSQL & ",tb1.J0133 as tb1_J0133"         '　その他
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135"         '　　　　　　　　（当年度・その他）
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136"         '　　　　　受診勧奨者対象者数を除く。
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137"         '　　　　　40～64歳
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138"         '　　　　　その他
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139"         '計
        strSQL = strSQL & ",tb1.J0141 as tb1_J0141"         '　40～64歳
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142"         '　（X1,000円）
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143"         '　その他
        strSQL = strSQL & ",tb1.J0145 as tb1_J0145"         '　　　　　　（当年度・その他）
        strSQL = strSQL & ",tb1.J0146 as tb1_J0146"         '　　　　　　受診勧奨対象者数を除く
        strSQL = strSQL & ",tb1.J0147 as tb1_J0147"         '　　　　　（X1,000円）
        strSQL = strSQL & ",tb1.J0148 as tb1_J0148"         '　　　　　計
        strSQL = strSQL & ",tb1.J0149 as tb1_J0149"         '　　　　　　（当年度）
        strSQL = strSQL & ",tb1.J0151 as tb1_J0151"         '　　　　　　（過年度）
        strSQL = strSQL & ",tb1.J0152 as tb1_J0152"         '　　　　　　（X1,000円）
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"         '計
        strSQL = strSQL & ",tb1.J0162 as tb1_J0162"         '　40～64歳
        strSQL = strSQL & ",tb1.J0163 as tb1_J0163"         '　その他
        strSQL = strSQL & ",tb1.J0165 as tb1_J0165"         '　　　　　　　　（当年度・その他）
        strSQL = strSQL & ",tb1.J0166 as tb1_J0166"         '　　　　　　　　受診勧奨者対象者数を除く
        strSQL = strSQL & ",tb1.J0167 as tb1_J0167"         '　　　　　　　　40～64歳
        strSQL = strSQL & ",tb1.J0168 as tb1_J0168"         '　　　　　　　　その他
        strSQL = strSQL & ",tb1.J0169 as tb1_J0169"         '　　　　　　　　（X1,000円）
        strSQL = strSQL & ",tb1.J0171 as tb1_J0171"         '計
        strSQL = strSQL & ",tb1.J0172 as tb1_J0172"         '　40～64歳
        strSQL = strSQL & ",tb1.J0173 as tb1_J0173"         '　その他
        strSQL = strSQL & ",tb1.J0175 as tb1_J0175"         '　　　　　　　（当年度・その他）
        strSQL = strSQL & ",tb1.J0176 as tb1_J0176"         '　　　　　　　受診勧奨者対象者数を除く
        strSQL = strSQL & ",tb1.J0177 as tb1_J0177"         '　　　　　　　計（X1,000円）
        strSQL = strSQL & ",tb1.J0178 as tb1_J0178"         '　　　　　40～64歳
        strSQL = strSQL & ",tb1.J0179 as tb1_J0179"         '　　　　　その他
        strSQL = strSQL & ",tb1.J0181 as tb1_J0181"         '　　　a　　計
        strSQL = strSQL & ",tb1.J0182 as tb1_J0182"         '　　　　　　（当年度）
        strSQL = strSQL & ",tb1.J0191 as tb1_J0191"         ' "　　ｂ　　（過年度）"
        strSQL = strSQL & ",tb1.J0192 as tb1_J0192"         '　　　　　（X1,000円）
        strSQL = strSQL & ",tb1.J0193 as tb1_J0193"         '　平均材料比率
        ' The table read here is also the one updated in the loop, while the reader over it is
        ' still open.
        strSQL = strSQL & " from JISY08K7 as tb1"                     '事業概況報告
        ' NENDO is compared as a quoted text literal built from FiscalYear, while TCD and HCD
        ' below are compared as unquoted numbers.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "                      '年度
        strSQL = strSQL & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "             '健保組合コード
        ' gikbn1 is spliced in as a literal so the OR picks one branch: with 0 the text becomes
        ' "(tb1.HCD = n and 0 = 0)", selecting only InsurerNumber; with 1 only the subquery branch
        ' can be true; any other value makes both branches false and no rows are selected.
        strSQL = strSQL & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)"     '保険者コード
        ' Correlated subquery on the same TCD/HCD: an insurer is included in the gikbn1 = 1 case
        ' only if its 保険者マスタ SEL equals 1; with no master row the subquery yields NULL and the
        ' comparison is not true, so that insurer is left out.
        strSQL = strSQL & " or " & "(" & " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1" & "  and   " & gikbn1.ToString & "= 1)"
        ' Closes the parenthesis opened before the first branch, so the HCD range and KBN
        ' conditions below apply to both branches of the OR.
        strSQL = strSQL & ")"
        ' BETWEEN is inclusive, so HCD 300 and 887 are both processed even when gikbn1 = 0 names
        ' an insurer; an InsurerNumber outside this range yields no rows.
        strSQL = strSQL & "  and " & " tb1.HCD between 300 and 887"     '保険者コード
        ' Only rows with KBN '7321' are recalculated.
        strSQL = strSQL & "  and " & " tb1.KBN = '7321' "     '過年度分識別コード

        ' Any exception from the SELECT, a column conversion, a Refer2 lookup or an UPDATE ends
        ' the whole loop and is rethrown below; rows already updated before the failure stay as
        ' they were written.
        Try

            'SELECT文の実行
            OdrData = _database.ExecuteSql2(strSQL)
            ' With no matching rows nothing is updated and the function still returns True.
            If OdrData.HasRows() = True Then
                ' Processes each selected row in turn; the UPDATE for a row is executed before the
                ' next Read.
                Do Until OdrData.Read = False
                    ' These locals are declared inside the loop body without initializers. VB
                    ' would let them keep the previous row's value, but every one is assigned
                    ' below before it is used, so no value leaks between rows.
                    Dim Date1 As Date       '年度
                    Dim Str1 As String      '過年度分識別コード
                    Dim Dec0011 As Decimal  '当年度-前期高齢
                    Dim Dec0012 As Decimal  '当年度-後期高齢
                    Dim Dec0015 As Decimal  '解散組合員数A
                    Dim Dec0016 As Decimal  '解散組合員数において被保険者数、被扶養者数に異動があった者A
                    Dim Dec0017 As Decimal  '特定健診等対象者数B
                    ' The xx08/xx09 pairs (1508/1509, 2508/2509, 3508/3509, 4508/4509) come from
                    ' JISY08KF732, not from the selected row. Each pair is both written back as-is
                    ' and added into the block totals.
                    Dim Dec1508 As Decimal
                    Dim Dec1509 As Decimal
                    Dim Dec0031 As Decimal  '過年度-後期高齢
                    Dim Dec0032 As Decimal  '解散組合員数にかかる任継任継組合員　Ａ
                    Dim Dec0035 As Decimal  '任継組合員数Ｂ
                    Dim Dec0036 As Decimal  '加入者数に異動があった任継組合員数Ｃ
                    Dim Dec0037 As Decimal  '40歳以上64歳までのその他加入者数Ｄ
                    Dim Dec2508 As Decimal
                    Dim Dec2509 As Decimal
                    Dim Dec0051 As Decimal  '過年度-その他計
                    Dim Dec0052 As Decimal  '過年度-40～64歳
                    Dim Dec0055 As Decimal  '解散組合員数にかかる任継組合員数　Ａ
                    Dim Dec0056 As Decimal  '任継組合員数　　Ｂ
                    Dim Dec0057 As Decimal  '40歳以上64歳までのその他加入者数　Ｃ
                    Dim Dec0071 As Decimal  '事後重症化予防
                    Dim Dec0072 As Decimal  '　保健指導　対象者数　継続分
                    Dim Dec0075 As Decimal  '受診勧奨対象者数
                    Dim Dec0076 As Decimal  '受診勧奨対象者のうち医療機関未受診者数
                    Dim Dec3508 As Decimal
                    Dim Dec3509 As Decimal
                    Dim Dec0091 As Decimal  '過年度-40～64歳
                    Dim Dec0092 As Decimal  '任継組合員数　　Ｂ
                    Dim Dec0095 As Decimal  '過年度-その他
                    Dim Dec0096 As Decimal  '受診勧奨対象者数
                    Dim Dec4508 As Decimal
                    Dim Dec4509 As Decimal
                    Dim Dec0111 As Decimal  '　　　　　　その他計
                    Dim Dec0112 As Decimal  '　　　　　　40～64歳
                    Dim Dec0115 As Decimal  '　　　　　　　受診勧奨対象者数
                    Dim Dec0116 As Decimal  '　　　　　　　受診勧奨対象者のうち医療機関未受診者数
                    Dim Dec0131 As Decimal  '計
                    Dim Dec0132 As Decimal  '　40～64歳
                    Dim Dec0135 As Decimal  '　　　　　　　　（当年度・その他）
                    Dim Dec0136 As Decimal  '　　　　　受診勧奨者対象者数を除く。
                    Dim Dec0141 As Decimal  '　40～64歳
                    Dim Dec0142 As Decimal  '　（X1,000円）
                    Dim Dec0145 As Decimal  '　　　　　　（当年度・その他）
                    Dim Dec0146 As Decimal  '　　　　　　受診勧奨対象者数を除く
                    Dim Dec0147 As Decimal  '　　　　　（X1,000円）
                    Dim Dec0161 As Decimal  '計
                    Dim Dec0162 As Decimal  '　40～64歳
                    Dim Dec0165 As Decimal  '　　　　　　　　（当年度・その他）
                    Dim Dec0166 As Decimal  '　　　　　　　　受診勧奨者対象者数を除く
                    Dim Dec0171 As Decimal  '計
                    Dim Dec0172 As Decimal  '　40～64歳
                    Dim Dec0175 As Decimal  '　　　　　　　（当年度・その他）
                    Dim Dec0176 As Decimal  '　　　　　　　受診勧奨者対象者数を除く
                    Dim Dec0177 As Decimal  '　　　　　　　計（X1,000円）
                    ' Base rate used by the J0139 and J0169 calculations and stored in J0001.
                    Dim Dec_wk As Decimal   '基礎率
                    ' Dec7 and Dec8 are the first components of the J0061 and J0062 totals.
                    Dim Dec7 As Decimal
                    Dim Dec8 As Decimal
                    Dim DecJ0038 As Decimal
                    Dim DecJ0039 As Decimal
                    Dim DecJ0058 As Decimal
                    Dim DecJ0059 As Decimal
                    Dim DecJ0061 As Decimal
                    Dim DecJ0062 As Decimal
                    Dim DecJ0078 As Decimal
                    Dim DecJ0079 As Decimal
                    Dim DecJ0098 As Decimal
                    Dim DecJ0099 As Decimal
                    Dim DecJ0118 As Decimal
                    Dim DecJ0119 As Decimal
                    Dim DecJ0121 As Decimal
                    Dim DecJ0122 As Decimal
                    Dim DecJ0138 As Decimal
                    Dim DecJ0139 As Decimal
                    Dim DecJ0148 As Decimal
                    Dim DecJ0149 As Decimal
                    Dim DecJ0151 As Decimal
                    Dim DecJ0152 As Decimal
                    Dim DecJ0168 As Decimal
                    Dim DecJ0169 As Decimal
                    Dim DecJ0178 As Decimal
                    Dim DecJ0179 As Decimal
                    Dim DecJ0181 As Decimal
                    Dim DecJ0182 As Decimal
                    Dim DecJ0191 As Decimal
                    Dim DecJ0192 As Decimal

                    'SELECT文の値を変数に格納
                    Date1 = OdrData("tb1_NENDO")      '年度
                    ' Implicit conversions from the reader's Object values: a NULL column makes
                    ' the conversion throw, which aborts the run through the Catch.
                    Str1 = OdrData("tb1_KBN")         '過年度分識別コード
                    Dec0011 = OdrData("tb1_J0011")
                    Dec0012 = OdrData("tb1_J0012")
                    Dec0015 = OdrData("tb1_J0015")
                    Dec0016 = OdrData("tb1_J0016")
                    Dec0017 = OdrData("tb1_J0017")
                    ' Each lookup filters JISY08KF732 on the current row's NENDO (quoted), TCD,
                    ' HCD (unquoted) and Str1 as KBN, with "" as the last argument. The same
                    ' filter text is repeated in every Refer2 call below, so a key change must be
                    ' made in each of them.
                    Dec1508 = Refer2("JISY08KF732", "J1508", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec1509 = Refer2("JISY08KF732", "J1509", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec0031 = OdrData("tb1_J0031")
                    Dec0032 = OdrData("tb1_J0032")
                    Dec0035 = OdrData("tb1_J0035")
                    Dec0036 = OdrData("tb1_J0036")
                    Dec0037 = OdrData("tb1_J0037")
                    Dec2508 = Refer2("JISY08KF732", "J2508", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec2509 = Refer2("JISY08KF732", "J2509", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec0051 = OdrData("tb1_J0051")
                    Dec0052 = OdrData("tb1_J0052")
                    Dec0055 = OdrData("tb1_J0055")
                    Dec0056 = OdrData("tb1_J0056")
                    Dec0057 = OdrData("tb1_J0057")
                    Dec0071 = OdrData("tb1_J0071")
                    Dec0072 = OdrData("tb1_J0072")
                    Dec0075 = OdrData("tb1_J0075")
                    Dec0076 = OdrData("tb1_J0076")
                    Dec3508 = Refer2("JISY08KF732", "J3508", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec3509 = Refer2("JISY08KF732", "J3509", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec0091 = OdrData("tb1_J0091")
                    Dec0092 = OdrData("tb1_J0092")
                    Dec0095 = OdrData("tb1_J0095")
                    Dec0096 = OdrData("tb1_J0096")
                    Dec4508 = Refer2("JISY08KF732", "J4508", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec4509 = Refer2("JISY08KF732", "J4509", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    Dec0111 = OdrData("tb1_J0111")
                    Dec0112 = OdrData("tb1_J0112")
                    Dec0115 = OdrData("tb1_J0115")
                    Dec0116 = OdrData("tb1_J0116")
                    Dec0131 = OdrData("tb1_J0131")
                    Dec0132 = OdrData("tb1_J0132")
                    Dec0135 = OdrData("tb1_J0135")
                    Dec0136 = OdrData("tb1_J0136")
                    Dec0141 = OdrData("tb1_J0141")
                    Dec0142 = OdrData("tb1_J0142")
                    Dec0145 = OdrData("tb1_J0145")
                    Dec0146 = OdrData("tb1_J0146")
                    Dec0147 = OdrData("tb1_J0147")
                    Dec0161 = OdrData("tb1_J0161")
                    Dec0162 = OdrData("tb1_J0162")
                    Dec0165 = OdrData("tb1_J0165")
                    Dec0166 = OdrData("tb1_J0166")
                    Dec0171 = OdrData("tb1_J0171")
                    Dec0172 = OdrData("tb1_J0172")
                    Dec0175 = OdrData("tb1_J0175")
                    Dec0176 = OdrData("tb1_J0176")
                    Dec0177 = OdrData("tb1_J0177")

                    '**** 基礎率取得 ****
                    Dec_wk = _common.Round(Refer2("基礎率", "率", "年度 = '" & Date1 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Example: J0011 = 100 and J0015 = 10 give Dec7 = 90; J0012 = 20 and J0017 = 5
                    ' give Dec8 = 25.
                    Dec7 = Dec0011 - Dec0015
                    Dec8 = Dec0012 + Dec0017

                    ' The same pattern, minus J0035 or J0055, is applied to J0031 and J0051. The
                    ' 80% figure is then taken of that difference and truncated before the Ｄ/Ｃ
                    ' count is added.
                    DecJ0038 = Dec0031 - Dec0035
                    ' Example: DecJ0038 = 37 gives 37*8/10 = 29.6, truncated by ROUND_DOWN to 29;
                    ' with J0037 = 5 the result is 34. The division happens before rounding, so
                    ' the truncation applies to the 80% value only.
                    DecJ0039 = _common.Round((DecJ0038 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + Dec0037
                    DecJ0058 = Dec0051 - Dec0055
                    DecJ0059 = _common.Round((DecJ0058 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + Dec0057
                    DecJ0061 = Dec7 + Dec1508 + DecJ0038 + Dec2508 + DecJ0058
                    DecJ0062 = Dec8 + Dec1509 + DecJ0039 + Dec2509 + DecJ0059

                    ' The second block has the same shape with no 80% step: each "target" is a
                    ' difference (J0071−J0075, J0091−J0095, J0111−J0115), and each companion is
                    ' copied unchanged from J0072/J0092/J0112.
                    DecJ0078 = Dec0071 - Dec0075
                    DecJ0079 = Dec0072
                    DecJ0098 = Dec0091 - Dec0095
                    DecJ0099 = Dec0092
                    DecJ0118 = Dec0111 - Dec0115
                    DecJ0119 = Dec0112
                    ' Block totals built the same way as J0061/J0062, but from the 3508/3509 and
                    ' 4508/4509 lookups.
                    DecJ0121 = DecJ0078 + Dec3508 + DecJ0098 + Dec4508 + DecJ0118
                    DecJ0122 = DecJ0079 + Dec3509 + DecJ0099 + Dec4509 + DecJ0119

                    ' In the third block, J0139 is two separately truncated parts: 80% of the
                    ' difference plus the difference times the base rate.
                    DecJ0138 = Dec0131 - Dec0135
                    ' Example: DecJ0138 = 37 and Dec_wk = 0.05 give 29 + ROUND_DOWN(1.85) = 29 + 1
                    ' = 30.
                    DecJ0139 = _common.Round((DecJ0138 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(DecJ0138 * Dec_wk, 0, enmRoundType.ROUND_DOWN)
                    DecJ0148 = Dec0141 - Dec0145
                    ' J0149 adds J0142 and J0147 as stored, with no rate applied; J0151/J0152 then
                    ' sum the two halves of this block.
                    DecJ0149 = Dec0142 + Dec0147
                    DecJ0151 = DecJ0138 + DecJ0148
                    DecJ0152 = DecJ0139 + DecJ0149

                    ' The fourth block mirrors the third, except for how J0169 is rounded.
                    DecJ0168 = Dec0161 - Dec0165
                    ' Here the rate is added to 0.8 and truncated once, so the result can differ
                    ' from the two-step J0139 rule. DecJ0168 = 37 with Dec_wk = 0.05 gives 37*0.85
                    ' = 31.45 → 31, where the third block would give 30. 0.8 is a Double literal,
                    ' so this product is evaluated in floating point.
                    DecJ0169 = _common.Round(DecJ0168 * (0.8 + Dec_wk), 0, enmRoundType.ROUND_DOWN)
                    DecJ0178 = Dec0171 - Dec0175
                    DecJ0179 = Dec0172 + Dec0177
                    DecJ0181 = DecJ0168 + DecJ0178
                    DecJ0182 = DecJ0169 + DecJ0179

                    ' Grand totals across the four blocks; they depend on every block total above
                    ' and feed the J0193 ratio.
                    DecJ0191 = DecJ0061 + DecJ0121 + DecJ0151 + DecJ0181
                    DecJ0192 = DecJ0062 + DecJ0122 + DecJ0152 + DecJ0182

                    'UPDATE文生成
                    updStr = "UPDATE JISY08K7 SET "
                    ' The Decimal values are concatenated straight into the SQL text as numeric
                    ' literals, so the whole statement is plain text with no parameters.
                    updStr = updStr & " J0001 =  " & Dec_wk
                    ' Example: J0011 = 100, J0012 = 20, J0015 = 10, J0016 = 3 give J0013 = 67. The
                    ' same four-term subtraction pattern recurs for J0033, J0053, J0073, J0093,
                    ' J0113, J0133, J0143, J0163 and J0173.
                    updStr = updStr & ",J0013 =  " & (Dec0011 - Dec0012 - Dec0015 - Dec0016)     '当年度-前期高齢-後期高齢-過年度-前期高齢-団体解散組合員数
                    updStr = updStr & ",J0018 =  " & Dec7
                    updStr = updStr & ",J0019 =  " & Dec8
                    ' J0021–J0027 are copied from J1501–J1506 of the matching JISY08KF732 row,
                    ' inserted as whatever text form Refer2's result takes.
                    updStr = updStr & ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    ' Stores the same Dec1508/Dec1509 that were added into J0061/J0062, so the
                    ' stored parts and the totals stay consistent within one run.
                    updStr = updStr & ",J0028 =  " & Dec1508
                    updStr = updStr & ",J0029 =  " & Dec1509
                    updStr = updStr & ",J0033 =  " & (Dec0031 - Dec0032 - Dec0035 - Dec0036)
                    updStr = updStr & ",J0038 =  " & DecJ0038
                    updStr = updStr & ",J0039 =  " & DecJ0039
                    ' J0041–J0047 are filled from J2501–J2506 the same way J0021–J0027 come from
                    ' J1501–J1506.
                    updStr = updStr & ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0048 =  " & Dec2508
                    updStr = updStr & ",J0049 =  " & Dec2509
                    updStr = updStr & ",J0053 =  " & (Dec0051 - Dec0052 - Dec0055 - Dec0056)
                    updStr = updStr & ",J0058 =  " & DecJ0058
                    updStr = updStr & ",J0059 =  " & DecJ0059
                    updStr = updStr & ",J0061 =  " & DecJ0061
                    updStr = updStr & ",J0062 =  " & DecJ0062
                    ' J0063 is reset to 0 on every run, whatever it held before; J0123 below gets
                    ' the same treatment.
                    updStr = updStr & ",J0063 =  " & 0
                    updStr = updStr & ",J0073 =  " & (Dec0071 - Dec0072 - Dec0075 - Dec0076)
                    updStr = updStr & ",J0078 =  " & DecJ0078
                    updStr = updStr & ",J0079 =  " & DecJ0079
                    ' J0081–J0086 come from J3501–J3505; J0101–J0106 below use J4501–J4505 in the
                    ' same way.
                    updStr = updStr & ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0088 =  " & Dec3508
                    updStr = updStr & ",J0089 =  " & Dec3509
                    updStr = updStr & ",J0093 =  " & (Dec0091 - Dec0092 - Dec0095 - Dec0096)
                    updStr = updStr & ",J0098 =  " & DecJ0098
                    updStr = updStr & ",J0099 =  " & DecJ0099
                    updStr = updStr & ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrData("tb1_TCD") & " And " & "HCD" & " = " & OdrData("tb1_HCD") & " And " & "KBN" & " = '" & Str1 & "'", "")
                    updStr = updStr & ",J0108 =  " & Dec4508
                    updStr = updStr & ",J0109 =  " & Dec4509
                    updStr = updStr & ",J0113 =  " & (Dec0111 - Dec0112 - Dec0115 - Dec0116)
                    updStr = updStr & ",J0118 =  " & DecJ0118
                    updStr = updStr & ",J0119 =  " & DecJ0119
                    updStr = updStr & ",J0121 =  " & DecJ0121
                    updStr = updStr & ",J0122 =  " & DecJ0122
                    updStr = updStr & ",J0123 =  " & 0
                    updStr = updStr & ",J0133 =  " & (Dec0131 - Dec0132 - Dec0135 - Dec0136)
                    updStr = updStr & ",J0138 =  " & DecJ0138
                    updStr = updStr & ",J0139 =  " & DecJ0139
                    updStr = updStr & ",J0143 =  " & (Dec0141 - Dec0142 - Dec0145 - Dec0146)
                    updStr = updStr & ",J0148 =  " & DecJ0148
                    updStr = updStr & ",J0149 =  " & DecJ0149
                    updStr = updStr & ",J0151 =  " & DecJ0151
                    updStr = updStr & ",J0152 =  " & DecJ0152
                    updStr = updStr & ",J0163 =  " & (Dec0161 - Dec0162 - Dec0165 - Dec0166)
                    updStr = updStr & ",J0168 =  " & DecJ0168
                    updStr = updStr & ",J0169 =  " & DecJ0169
                    updStr = updStr & ",J0173 =  " & (Dec0171 - Dec0172 - Dec0175 - Dec0176)
                    updStr = updStr & ",J0178 =  " & DecJ0178
                    updStr = updStr & ",J0179 =  " & DecJ0179
                    updStr = updStr & ",J0181 =  " & DecJ0181
                    updStr = updStr & ",J0182 =  " & DecJ0182
                    updStr = updStr & ",J0191 =  " & DecJ0191
                    updStr = updStr & ",J0192 =  " & DecJ0192
                    ' Ratio of the two grand totals, rounded to 8 decimals; a zero J0191 stores 0
                    ' to avoid dividing by zero. Example: J0192 = 1200 and J0191 = 400 give 3.
                    updStr = updStr & ",J0193 =  " & If(DecJ0191 = 0, 0, _common.Round(DecJ0192 / DecJ0191, 8, enmRoundType.ROUND_OFF))
                    ' Keys the update on the PKSEQ of the row just read, so each selected row
                    ' receives its own recalculated values.
                    updStr += " where PKSEQ = " & OdrData("tb1_PKSEQ") & ";"

                    'UPDATE実行
                    _database.ExecuteSql(updStr)
                Loop
            End If

            ' Reached only after every selected row has been updated; Exit Function still passes
            ' through the Finally block.
            J070321更 = True
            Exit Function

        Catch ex As Exception
            ' Every failure is rethrown with the method name prefixed and the original kept as the
            ' inner exception, so callers see either True or an exception.
            Throw New Exception("J070321更 " & ex.Message, ex)
        Finally
            'SQL実行削除
            If OdrData IsNot Nothing Then
                ' Runs on both the success and the exception path, so the reader is released even
                ' when an UPDATE fails part-way through the loop.
                OdrData.Dispose()
            End If
        End Try

    End Function

#End Region


End Class
