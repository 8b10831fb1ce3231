' Recomputes derived amounts in JISY08K7 for the KBN '7416' rows of the class's FiscalYear and
' PrefectureNumber, covering either a single insurer or every insurer flagged in 保険者マスタ. J070416更
' selects the matching rows and handles them one at a time. For each row it reads the input
' columns, pulls extra figures from JISY08KF742 and a rate from 基礎率 through Refer2, derives group
' subtotals and grand totals, and writes them back with one UPDATE keyed by PKSEQ. The select
' reader stays open while each UPDATE runs through _database.ExecuteSql, and the Finally block
' disposes it on every exit path.
Option Explicit On

Imports System
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses the insurer filter: 0 keeps only HCD = InsurerNumber, and 1 keeps every HCD
    ''' whose 保険者マスタ row for the same TCD and HCD has SEL = 1. Any other value matches no rows. The
    ''' method returns True once all selected rows are updated, including when nothing matched. Any
    ''' failure is rethrown, so callers see either True or an exception.
    ''' </summary>
    Public Function J070416更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim objReader As OdbcDataReader = Nothing
        Dim UPD_SQL As String
        Dim strSQL As String
        ' Default result, replaced by True only on the success path, since the Catch block always
        ' rethrows.
        J070416更 = False
        'SQL文の編集
        strSQL = "select "
        ' Each column is aliased with a tb1_ prefix, and the loop reads values by these alias
        ' names, so renaming an alias means changing the matching objReader key too.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.KBN as tb1_KBN"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & ",tb1.J0021 as tb1_J0021"
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022"
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023"
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025"
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026"
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027"
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028"
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029"
        strSQL = strSQL & ",tb1.J0031 as tb1_J0031"
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032"
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035"
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036"
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037"
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038"
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039"
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043"
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046"
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047"
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048"
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049"
        strSQL = strSQL & ",tb1.J0051 as tb1_J0051"
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052"
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"
        strSQL = strSQL & ",tb1.J0055 as tb1_J0055"
        strSQL = strSQL & ",tb1.J0056 as tb1_J0056"
        strSQL = strSQL & ",tb1.J0057 as tb1_J0057"
        strSQL = strSQL & ",tb1.J0058 as tb1_J0058"
        strSQL = strSQL & ",tb1.J0059 as tb1_J0059"
        strSQL = strSQL & ",tb1.J0061 as tb1_J0061"
        strSQL = strSQL & ",tb1.J0062 as tb1_J0062"
        strSQL = strSQL & ",tb1.J0063 as tb1_J0063"
        strSQL = strSQL & ",tb1.J0071 as tb1_J0071"
        strSQL = strSQL & ",tb1.J0072 as tb1_J0072"
        strSQL = strSQL & ",tb1.J0073 as tb1_J0073"
        strSQL = strSQL & ",tb1.J0075 as tb1_J0075"
        strSQL = strSQL & ",tb1.J0076 as tb1_J0076"
        strSQL = strSQL & ",tb1.J0078 as tb1_J0078"
        strSQL = strSQL & ",tb1.J0079 as tb1_J0079"
        strSQL = strSQL & ",tb1.J0081 as tb1_J0081"
        strSQL = strSQL & ",tb1.J0082 as tb1_J0082"
        strSQL = strSQL & ",tb1.J0083 as tb1_J0083"
        strSQL = strSQL & ",tb1.J0085 as tb1_J0085"
        strSQL = strSQL & ",tb1.J0086 as tb1_J0086"
        strSQL = strSQL & ",tb1.J0088 as tb1_J0088"
        strSQL = strSQL & ",tb1.J0089 as tb1_J0089"
        strSQL = strSQL & ",tb1.J0091 as tb1_J0091"
        strSQL = strSQL & ",tb1.J0092 as tb1_J0092"
        strSQL = strSQL & ",tb1.J0093 as tb1_J0093"
        strSQL = strSQL & ",tb1.J0095 as tb1_J0095"
        strSQL = strSQL & ",tb1.J0096 as tb1_J0096"
        strSQL = strSQL & ",tb1.J0098 as tb1_J0098"
        strSQL = strSQL & ",tb1.J0099 as tb1_J0099"
        strSQL = strSQL & ",tb1.J0101 as tb1_J0101"
        strSQL = strSQL & ",tb1.J0102 as tb1_J0102"
        strSQL = strSQL & ",tb1.J0103 as tb1_J0103"
        strSQL = strSQL & ",tb1.J0105 as tb1_J0105"
        strSQL = strSQL & ",tb1.J0106 as tb1_J0106"
        strSQL = strSQL & ",tb1.J0108 as tb1_J0108"
        strSQL = strSQL & ",tb1.J0109 as tb1_J0109"
        strSQL = strSQL & ",tb1.J0111 as tb1_J0111"
        strSQL = strSQL & ",tb1.J0112 as tb1_J0112"
        strSQL = strSQL & ",tb1.J0113 as tb1_J0113"
        strSQL = strSQL & ",tb1.J0115 as tb1_J0115"
        strSQL = strSQL & ",tb1.J0116 as tb1_J0116"
        strSQL = strSQL & ",tb1.J0118 as tb1_J0118"
        strSQL = strSQL & ",tb1.J0119 as tb1_J0119"
        strSQL = strSQL & ",tb1.J0121 as tb1_J0121"
        strSQL = strSQL & ",tb1.J0122 as tb1_J0122"
        strSQL = strSQL & ",tb1.J0123 as tb1_J0123"
        strSQL = strSQL & ",tb1.J0131 as tb1_J0131"
        strSQL = strSQL & ",tb1.J0132 as tb1_J0132"
        strSQL = strSQL & ",tb1.J0133 as tb1_J0133"
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135"
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136"
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137"
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138"
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139"
        strSQL = strSQL & ",tb1.J0141 as tb1_J0141"
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142"
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143"
        strSQL = strSQL & ",tb1.J0145 as tb1_J0145"
        strSQL = strSQL & ",tb1.J0146 as tb1_J0146"
        strSQL = strSQL & ",tb1.J0147 as tb1_J0147"
        strSQL = strSQL & ",tb1.J0148 as tb1_J0148"
        strSQL = strSQL & ",tb1.J0149 as tb1_J0149"
        strSQL = strSQL & ",tb1.J0151 as tb1_J0151"
        strSQL = strSQL & ",tb1.J0152 as tb1_J0152"
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"
        strSQL = strSQL & ",tb1.J0162 as tb1_J0162"
        strSQL = strSQL & ",tb1.J0163 as tb1_J0163"
        strSQL = strSQL & ",tb1.J0165 as tb1_J0165"
        strSQL = strSQL & ",tb1.J0166 as tb1_J0166"
        strSQL = strSQL & ",tb1.J0167 as tb1_J0167"
        strSQL = strSQL & ",tb1.J0168 as tb1_J0168"
        strSQL = strSQL & ",tb1.J0169 as tb1_J0169"
        strSQL = strSQL & ",tb1.J0171 as tb1_J0171"
        strSQL = strSQL & ",tb1.J0172 as tb1_J0172"
        strSQL = strSQL & ",tb1.J0173 as tb1_J0173"
        strSQL = strSQL & ",tb1.J0175 as tb1_J0175"
        strSQL = strSQL & ",tb1.J0176 as tb1_J0176"
        strSQL = strSQL & ",tb1.J0177 as tb1_J0177"
        strSQL = strSQL & ",tb1.J0178 as tb1_J0178"
        strSQL = strSQL & ",tb1.J0179 as tb1_J0179"
        strSQL = strSQL & ",tb1.J0181 as tb1_J0181"
        strSQL = strSQL & ",tb1.J0182 as tb1_J0182"
        strSQL = strSQL & ",tb1.J0191 as tb1_J0191"
        strSQL = strSQL & ",tb1.J0192 as tb1_J0192"
        strSQL = strSQL & ",tb1.J0193 as tb1_J0193"
        strSQL = strSQL & " from JISY08K7 as tb1"
        ' NENDO is compared as a quoted string, while PrefectureNumber, InsurerNumber and gikbn1
        ' are inlined unquoted as numbers; all values become part of the SQL text.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is inlined as a literal so the database evaluates the mode switch itself. For
        ' example, gikbn1 = 1 yields "and 1 = 0) or ((select SEL ...) = 1 and 1= 1)", so the HCD =
        ' InsurerNumber branch is false and only the 保険者マスタ flag decides.
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "
        ' The range applies in both modes, so in mode 0 an InsurerNumber outside 300–887 selects
        ' nothing.
        strSQL = strSQL & " and  tb1.HCD between 300 and 887 "
        ' The same KBN value read back from each row is reused in every JISY08KF742 lookup below.
        strSQL = strSQL & " and  tb1.KBN = '7416' "
        Try
            'SQLの実行
            objReader = _database.ExecuteSql2(strSQL)
            'データ有の場合
            If objReader.HasRows = True Then
                ' One iteration per selected row; that row's UPDATE is issued before the next Read
                ' advances the reader.
                Do Until (objReader.Read = False)
                    '----------------------------------------------------------------------------------------------------
                    Dim tb1_NENDO = CDate(objReader("tb1_NENDO"))
                    ' KBN stays a string because it is re-quoted into the lookup conditions.
                    Dim tb1_KBN As String = CStr(objReader("tb1_KBN"))
                    ' CDec on a NULL column would throw, which ends the whole run through the
                    ' Catch block.
                    Dim tb1_J0011 As Decimal = CDec(objReader("tb1_J0011"))
                    Dim tb1_J0012 As Decimal = CDec(objReader("tb1_J0012"))
                    Dim tb1_J0015 As Decimal = CDec(objReader("tb1_J0015"))
                    Dim tb1_J0016 As Decimal = CDec(objReader("tb1_J0016"))
                    Dim tb1_J0017 As Decimal = CDec(objReader("tb1_J0017"))
                    Dim tb1_J0028 As Decimal
                    ' The JISY08KF742 value (column J1508 for the same NENDO, TCD, HCD and KBN) is
                    ' used instead of the row's own J0028. It feeds the J0061 total and is also
                    ' written back to J0028.
                    tb1_J0028 = Refer2("JISY08KF742", "J1508", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0029 As Decimal
                    ' The J1509 lookup takes the same role for J0029 and feeds the J0062 total.
                    tb1_J0029 = Refer2("JISY08KF742", "J1509", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0031 As Decimal = CDec(objReader("tb1_J0031"))
                    Dim tb1_J0032 As Decimal = CDec(objReader("tb1_J0032"))
                    Dim tb1_J0035 As Decimal = CDec(objReader("tb1_J0035"))
                    Dim tb1_J0036 As Decimal = CDec(objReader("tb1_J0036"))
                    Dim tb1_J0037 As Decimal = CDec(objReader("tb1_J0037"))
                    Dim tb1_J0048 As Decimal
                    ' J2508 and J2509 from JISY08KF742 supply J0048 and J0049, which feed J0061
                    ' and J0062 in the same way.
                    tb1_J0048 = Refer2("JISY08KF742", "J2508", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0049 As Decimal
                    tb1_J0049 = Refer2("JISY08KF742", "J2509", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0051 As Decimal = CDec(objReader("tb1_J0051"))
                    Dim tb1_J0052 As Decimal = CDec(objReader("tb1_J0052"))
                    Dim tb1_J0055 As Decimal = CDec(objReader("tb1_J0055"))
                    Dim tb1_J0056 As Decimal = CDec(objReader("tb1_J0056"))
                    Dim tb1_J0057 As Decimal = CDec(objReader("tb1_J0057"))
                    Dim tb1_J0071 As Decimal = CDec(objReader("tb1_J0071"))
                    Dim tb1_J0072 As Decimal = CDec(objReader("tb1_J0072"))
                    Dim tb1_J0075 As Decimal = CDec(objReader("tb1_J0075"))
                    Dim tb1_J0076 As Decimal = CDec(objReader("tb1_J0076"))
                    Dim tb1_J0088 As Decimal
                    ' J3508 and J3509 supply J0088 and J0089, which feed the J0121 and J0122
                    ' totals.
                    tb1_J0088 = Refer2("JISY08KF742", "J3508", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0089 As Decimal
                    tb1_J0089 = Refer2("JISY08KF742", "J3509", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0091 As Decimal = CDec(objReader("tb1_J0091"))
                    Dim tb1_J0092 As Decimal = CDec(objReader("tb1_J0092"))
                    Dim tb1_J0095 As Decimal = CDec(objReader("tb1_J0095"))
                    Dim tb1_J0096 As Decimal = CDec(objReader("tb1_J0096"))
                    Dim tb1_J0108 As Decimal
                    ' J4508 and J4509 supply J0108 and J0109, which also feed J0121 and J0122.
                    tb1_J0108 = Refer2("JISY08KF742", "J4508", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0109 As Decimal
                    tb1_J0109 = Refer2("JISY08KF742", "J4509", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0111 As Decimal = CDec(objReader("tb1_J0111"))
                    Dim tb1_J0112 As Decimal = CDec(objReader("tb1_J0112"))
                    Dim tb1_J0115 As Decimal = CDec(objReader("tb1_J0115"))
                    Dim tb1_J0116 As Decimal = CDec(objReader("tb1_J0116"))
                    Dim tb1_J0131 As Decimal = CDec(objReader("tb1_J0131"))
                    Dim tb1_J0132 As Decimal = CDec(objReader("tb1_J0132"))
                    Dim tb1_J0135 As Decimal = CDec(objReader("tb1_J0135"))
                    Dim tb1_J0136 As Decimal = CDec(objReader("tb1_J0136"))
                    Dim tb1_J0141 As Decimal = CDec(objReader("tb1_J0141"))
                    Dim tb1_J0142 As Decimal = CDec(objReader("tb1_J0142"))
                    Dim tb1_J0145 As Decimal = CDec(objReader("tb1_J0145"))
                    Dim tb1_J0146 As Decimal = CDec(objReader("tb1_J0146"))
                    Dim tb1_J0147 As Decimal = CDec(objReader("tb1_J0147"))
                    Dim tb1_J0161 As Decimal = CDec(objReader("tb1_J0161"))
                    Dim tb1_J0162 As Decimal = CDec(objReader("tb1_J0162"))
                    Dim tb1_J0165 As Decimal = CDec(objReader("tb1_J0165"))
                    Dim tb1_J0166 As Decimal = CDec(objReader("tb1_J0166"))
                    Dim tb1_J0171 As Decimal = CDec(objReader("tb1_J0171"))
                    Dim tb1_J0172 As Decimal = CDec(objReader("tb1_J0172"))
                    Dim tb1_J0175 As Decimal = CDec(objReader("tb1_J0175"))
                    Dim tb1_J0176 As Decimal = CDec(objReader("tb1_J0176"))
                    Dim tb1_J0177 As Decimal = CDec(objReader("tb1_J0177"))
                    '率　抽出	特定健診等国庫負担割合	13
                    Dim J1301 As Decimal
                    ' The rate is looked up per row from 基礎率 using the row's NENDO after CDate
                    ' conversion and category 13. It is stored in J0001 and used as the extra
                    ' share in J0139 and J0169.
                    J1301 = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And " & "区分コード" & " = 13", "")
                    Dim J0013 As Decimal '【減免後】
                    ' This variable subtracts only two terms and is written to column J0018.
                    ' Column J0013 gets a four-term difference at the UPDATE. Example: J0011 =
                    ' 10000, J0012 = 2000, J0015 = 500 and J0016 = 300 give variable J0013 = 9500,
                    ' written to J0018, and column J0013 = 7200.
                    J0013 = tb1_J0011 - tb1_J0015
                    Dim J0019 As Decimal '【免除額】
                    ' Written to column J0019 and used as the first part of J0062.
                    J0019 = tb1_J0012 + tb1_J0017
                    Dim J0033 As Decimal '御請求額　一般
                    J0033 = tb1_J0031 - tb1_J0035
                    Dim J0039 As Decimal '差引決定額（一般）
                    ' The 8/10 share is rounded with ROUND_DOWN to 0 places before J0037 is added.
                    ' Example: J0031 = 1003 and J0035 = 0 give J0033 = 1003 and 802.4, which
                    ' ROUND_DOWN brings to 802, so J0039 = 802 + J0037.
                    J0039 = _common.Round(J0033 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037
                    Dim J0059 As Decimal '御請求額　退職者
                    J0059 = tb1_J0051 - tb1_J0055
                    Dim J0059_ As Decimal '差引決定額（退職者）
                    ' Named J0059_ because J0059 already holds the billed amount. At the UPDATE,
                    ' J0059 goes to column J0058 and J0059_ goes to column J0059. The 80% rule
                    ' matches J0039.
                    J0059_ = _common.Round(J0059 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057
                    Dim J0061 As Decimal
                    ' The first group's billed total is J0013 + J0033 + J0059 from this row plus
                    ' two figures from JISY08KF742. J0062 below is the parallel decided total.
                    J0061 = J0013 + tb1_J0028 + J0033 + tb1_J0048 + J0059
                    Dim J0062 As Decimal
                    J0062 = J0019 + tb1_J0029 + J0039 + tb1_J0049 + J0059_
                    Dim J0078 As Decimal '御請求額　その他
                    J0078 = tb1_J0071 - tb1_J0075
                    Dim J0079 As Decimal
                    ' Here the decided amount is J0072 passed through unchanged, with no 80%
                    ' rounding; the same holds for J0098 and J0118.
                    J0079 = tb1_J0072
                    Dim J0093 As Decimal '御請求額　继続組合員
                    J0093 = tb1_J0091 - tb1_J0095
                    Dim J0098 As Decimal
                    J0098 = tb1_J0092
                    Dim J0113 As Decimal '御請求額　任意継続被保険者
                    J0113 = tb1_J0111 - tb1_J0115
                    Dim J0118 As Decimal
                    J0118 = tb1_J0112
                    Dim J0121 As Decimal
                    ' The second group's totals follow the same five-part pattern as J0061 and
                    ' J0062, with J0088, J0089, J0108 and J0109 taken from JISY08KF742.
                    J0121 = J0078 + tb1_J0088 + J0093 + tb1_J0108 + J0113
                    Dim J0122 As Decimal
                    J0122 = J0079 + tb1_J0089 + J0098 + tb1_J0109 + J0118
                    Dim J0133 As Decimal
                    Dim J0139 As Decimal
                    J0133 = tb1_J0131 - tb1_J0135
                    ' Each share is rounded separately, so the result can be one lower than
                    ' J0169's single rounding. Example: J0133 = 1009 with a rate of 0.1 gives
                    ' 807.2 → 807 and 100.9 → 100, so J0139 = 907.
                    J0139 = _common.Round(J0133 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0133 * J1301, 0, enmRoundType.ROUND_DOWN)
                    Dim J0143 As Decimal
                    Dim J0147 As Decimal
                    Dim J0151 As Decimal
                    Dim J0152 As Decimal
                    J0143 = tb1_J0141 - tb1_J0145
                    ' The local J0147 adds tb1_J0142 and tb1_J0147 and is written to column J0149,
                    ' not J0147.
                    J0147 = tb1_J0142 + tb1_J0147
                    J0151 = J0133 + J0143
                    J0152 = J0139 + J0147
                    Dim J0163 As Decimal
                    Dim J0169 As Decimal
                    J0163 = tb1_J0161 - tb1_J0165
                    ' The rate is added before a single rounding, so the same input as J0139 gives
                    ' 1009 × 0.9 = 908.1 → 908. Because 0.8 is a Double literal, the product is
                    ' Double, and CDec brings it back to Decimal before rounding.
                    J0169 = _common.Round(CDec(J0163 * (0.8 + J1301)), 0, enmRoundType.ROUND_DOWN)
                    Dim J0173 As Decimal
                    Dim J0177 As Decimal
                    Dim J0181 As Decimal
                    Dim J0182 As Decimal
                    J0173 = tb1_J0171 - tb1_J0175
                    ' Written to column J0179; J0173 goes to J0178.
                    J0177 = tb1_J0172 + tb1_J0177
                    J0181 = J0163 + J0173
                    J0182 = J0169 + J0177
                    Dim J0191 As Decimal
                    ' The grand totals add the four group subtotals: J0061, J0121, J0151 and J0181
                    ' for billed, and J0062, J0122, J0152 and J0182 for decided.
                    J0191 = J0061 + J0121 + J0151 + J0181
                    Dim J0192 As Decimal
                    J0192 = J0062 + J0122 + J0152 + J0182
                    'SQL文の編集
                    UPD_SQL = "UPDATE JISY08K7 SET "
                    ' Stores the 基礎率 rate used for this row.
                    UPD_SQL = UPD_SQL & " J0001 =  " & J1301 & ""
                    ' This is the four-term difference computed inline, not the variable J0013.
                    UPD_SQL = UPD_SQL & ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016 & ""
                    UPD_SQL = UPD_SQL & ",J0018 =  " & J0013 & ""
                    UPD_SQL = UPD_SQL & ",J0019 =  " & J0019 & ""
                    ' J0021–J0027 (J0024 skipped) are copied straight from JISY08KF742 columns
                    ' J1501–J1506. Each Refer2 call is a separate lookup per column per row.
                    UPD_SQL = UPD_SQL & ",J0021 =  " & Refer2("JISY08KF742", "J1501", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0022 =  " & Refer2("JISY08KF742", "J1502", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0023 =  " & Refer2("JISY08KF742", "J1503", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0025 =  " & Refer2("JISY08KF742", "J1504", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0026 =  " & Refer2("JISY08KF742", "J1505", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0027 =  " & Refer2("JISY08KF742", "J1506", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0028 =  " & tb1_J0028 & ""
                    UPD_SQL = UPD_SQL & ",J0029 =  " & tb1_J0029 & ""
                    ' Column J0033 gets the four-term difference, J0038 the two-term variable
                    ' J0033, and J0039 the 80% amount.
                    UPD_SQL = UPD_SQL & ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036 & ""
                    UPD_SQL = UPD_SQL & ",J0038 =  " & J0033 & ""
                    UPD_SQL = UPD_SQL & ",J0039 =  " & J0039 & ""
                    ' J0041–J0047 come from J2501–J2506, in the same pattern as J0021–J0027.
                    UPD_SQL = UPD_SQL & ",J0041 =  " & Refer2("JISY08KF742", "J2501", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0042 =  " & Refer2("JISY08KF742", "J2502", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0043 =  " & Refer2("JISY08KF742", "J2503", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0045 =  " & Refer2("JISY08KF742", "J2504", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0046 =  " & Refer2("JISY08KF742", "J2505", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0047 =  " & Refer2("JISY08KF742", "J2506", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0048 =  " & tb1_J0048 & ""
                    UPD_SQL = UPD_SQL & ",J0049 =  " & tb1_J0049 & ""
                    UPD_SQL = UPD_SQL & ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056 & ""
                    ' Column J0058 receives the billed amount and J0059 the decided amount, as
                    ' noted at their declarations.
                    UPD_SQL = UPD_SQL & ",J0058 =  " & J0059 & ""
                    UPD_SQL = UPD_SQL & ",J0059 =  " & J0059_ & ""
                    UPD_SQL = UPD_SQL & ",J0061 =  " & J0061 & ""
                    UPD_SQL = UPD_SQL & ",J0062 =  " & J0062 & ""
                    ' J0063, and J0123 below, are reset to 0 on every run.
                    UPD_SQL = UPD_SQL & ",J0063 =  " & 0 & ""
                    ' In this group, J0078 and J0079 take the variables of the same name. In the
                    ' groups that follow, the variables shift to the column five higher, for
                    ' example variable J0093 goes to J0098.
                    UPD_SQL = UPD_SQL & ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076 & ""
                    UPD_SQL = UPD_SQL & ",J0078 =  " & J0078 & ""
                    UPD_SQL = UPD_SQL & ",J0079 =  " & J0079 & ""
                    ' J0081–J0086 come from J3501–J3505.
                    UPD_SQL = UPD_SQL & ",J0081 =  " & Refer2("JISY08KF742", "J3501", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0082 =  " & Refer2("JISY08KF742", "J3502", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0083 =  " & Refer2("JISY08KF742", "J3503", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0085 =  " & Refer2("JISY08KF742", "J3504", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0086 =  " & Refer2("JISY08KF742", "J3505", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0088 =  " & tb1_J0088 & ""
                    UPD_SQL = UPD_SQL & ",J0089 =  " & tb1_J0089 & ""
                    ' Column J0098 receives variable J0093 (J0091 − J0095), and J0099 receives
                    ' variable J0098 (J0092).
                    UPD_SQL = UPD_SQL & ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096 & ""
                    UPD_SQL = UPD_SQL & ",J0098 =  " & J0093 & ""
                    UPD_SQL = UPD_SQL & ",J0099 =  " & J0098 & ""
                    ' J0101–J0106 come from J4501–J4505.
                    UPD_SQL = UPD_SQL & ",J0101 =  " & Refer2("JISY08KF742", "J4501", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0102 =  " & Refer2("JISY08KF742", "J4502", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0103 =  " & Refer2("JISY08KF742", "J4503", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0105 =  " & Refer2("JISY08KF742", "J4504", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0106 =  " & Refer2("JISY08KF742", "J4505", "NENDO = '" & objReader("tb1_NENDO") & "' And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "") & ""
                    UPD_SQL = UPD_SQL & ",J0108 =  " & tb1_J0108 & ""
                    UPD_SQL = UPD_SQL & ",J0109 =  " & tb1_J0109 & ""
                    ' Column J0118 receives variable J0113, and J0119 receives variable J0118
                    ' (J0112).
                    UPD_SQL = UPD_SQL & ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116 & ""
                    UPD_SQL = UPD_SQL & ",J0118 =  " & J0113 & ""
                    UPD_SQL = UPD_SQL & ",J0119 =  " & J0118 & ""
                    UPD_SQL = UPD_SQL & ",J0121 =  " & J0121 & ""
                    UPD_SQL = UPD_SQL & ",J0122 =  " & J0122 & ""
                    UPD_SQL = UPD_SQL & ",J0123 =  " & 0 & ""
                    ' J0138 and J0139 take the subtraction and the combined 80%-plus-rate amount
                    ' computed above.
                    UPD_SQL = UPD_SQL & ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136 & ""
                    UPD_SQL = UPD_SQL & ",J0138 =  " & J0133 & ""
                    UPD_SQL = UPD_SQL & ",J0139 =  " & J0139 & ""
                    ' J0148 receives J0143, and J0149 the local J0147.
                    UPD_SQL = UPD_SQL & ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146 & ""
                    UPD_SQL = UPD_SQL & ",J0148 =  " & J0143 & ""
                    UPD_SQL = UPD_SQL & ",J0149 =  " & J0147 & ""
                    UPD_SQL = UPD_SQL & ",J0151 =  " & J0151 & ""
                    UPD_SQL = UPD_SQL & ",J0152 =  " & J0152 & ""
                    ' J0168 and J0169 take the J0163 billed amount and its single-rounding decided
                    ' amount.
                    UPD_SQL = UPD_SQL & ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166 & ""
                    UPD_SQL = UPD_SQL & ",J0168 =  " & J0163 & ""
                    UPD_SQL = UPD_SQL & ",J0169 =  " & J0169 & ""
                    ' J0178 receives J0173, and J0179 the local J0177.
                    UPD_SQL = UPD_SQL & ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176 & ""
                    UPD_SQL = UPD_SQL & ",J0178 =  " & J0173 & ""
                    UPD_SQL = UPD_SQL & ",J0179 =  " & J0177 & ""
                    UPD_SQL = UPD_SQL & ",J0181 =  " & J0181 & ""
                    UPD_SQL = UPD_SQL & ",J0182 =  " & J0182 & ""
                    UPD_SQL = UPD_SQL & ",J0191 =  " & J0191 & ""
                    UPD_SQL = UPD_SQL & ",J0192 =  " & J0192 & ""
                    ' The ratio is forced to 0 when the billed total is 0, which avoids a division
                    ' by zero. Otherwise it is rounded to 8 places with ROUND_OFF. Example: J0192
                    ' = 750 and J0191 = 1000 give 0.75.
                    UPD_SQL = UPD_SQL & ",J0193 =  " & If(J0191 = 0, 0D, _common.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF)) & ""
                    ' Keyed on the PKSEQ just read, so only the current row changes.
                    UPD_SQL = UPD_SQL & " where PKSEQ = " & objReader("tb1_PKSEQ") & ";"
                    ' Runs while objReader is still open, one statement per row.
                    _database.ExecuteSql(UPD_SQL)
                    '----------------------------------------------------------------------------------------------------
                Loop
            End If
            ' Reached after the last row, or straight away when no rows matched.
            J070416更 = True
            Exit Function
        Catch Ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J070416更 " & Ex.Message, Ex)
        Finally
            ' objReader is still Nothing if ExecuteSql2 threw, so the check avoids disposing a
            ' null reference.
            If objReader IsNot Nothing Then
                objReader.Dispose()
            End If
        End Try
    End Function
End Class
