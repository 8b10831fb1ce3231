' Recomputes the summary figures of table JISY08K7 for the current fiscal year and prefecture,
' limited to rows with KBN '7113' and HCD between 300 and 887. One SELECT reads the matching rows.
' For each row, the code takes its stored amounts, adds figures looked up from JISY08KF712 and a
' rate from table 基礎率 through Refer2, and works out per-section pairs, group totals and a final
' ratio. Each row is then written back with its own UPDATE keyed by PKSEQ. The work relies on the
' class state FiscalYear, PrefectureNumber, InsurerNumber, _database and _common, and any failure
' is rethrown with the method name prefixed.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the row set. 0 means rows of InsurerNumber only, and 1 means rows of every
    ''' insurer whose 保険者マスタ entry has SEL = 1. Any other value satisfies neither branch of the
    ''' WHERE clause, so nothing is updated and the function still returns True.
    ''' </summary>
    Public Function J070113更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened before
        ' it disposes of it.
        Dim dr As OdbcDataReader = Nothing
        ' No path returns this False normally: either the Try block completes and sets True, or
        ' the exception is rethrown.
        J070113更 = False

        Dim strSQL As String
        ' Every column gets a tb1_ alias, and all the reader lookups below use those aliases. Any
        ' column read later must appear in this list, including the stored override columns such
        ' as tb1_J0018, which is read only when 入力フラグ01 is non-zero.
        strSQL = "select "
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
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & ",tb1.J0021 as tb1_J0021"
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022"
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023"
        strSQL = strSQL & ",tb1.J0024 as tb1_J0024"
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025"
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026"
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027"
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028"
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029"
        strSQL = strSQL & ",tb1.J0031 as tb1_J0031"
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032"
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"
        strSQL = strSQL & ",tb1.J0034 as tb1_J0034"
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035"
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036"
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037"
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038"
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039"
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043"
        strSQL = strSQL & ",tb1.J0044 as tb1_J0044"
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046"
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047"
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048"
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049"
        strSQL = strSQL & ",tb1.J0051 as tb1_J0051"
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052"
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"
        strSQL = strSQL & ",tb1.J0054 as tb1_J0054"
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
        strSQL = strSQL & ",tb1.J0134 as tb1_J0134"
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135"
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136"
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137"
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138"
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139"
        strSQL = strSQL & ",tb1.J0141 as tb1_J0141"
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142"
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143"
        strSQL = strSQL & ",tb1.J0144 as tb1_J0144"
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
        ' The ten input flags decide, section by section, whether the row's figures are recomputed
        ' (flag 0) or whether the values already stored in that section's J00x8/J00x9 columns are
        ' kept.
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

        strSQL = strSQL & " from JISY08K7 as tb1"

        ' NENDO is compared as quoted text, while TCD below is compared as an unquoted number.
        strSQL = strSQL & "  where tb1.NENDO =  " & "'" & FiscalYear & "' "
        strSQL = strSQL & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "

        ' gikbn1 is pasted into the SQL as a literal, so the database itself evaluates "0 = 0" or
        ' "1 = 1". With gikbn1 = 0, only this branch can be true, and it keeps rows whose HCD
        ' equals InsurerNumber.
        strSQL = strSQL & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and  " & " " & gikbn1.ToString & " = 0)" '普通(国保も含む)
        ' The subquery reads SEL for the row's own TCD/HCD pair. If 保険者マスタ has no such entry, the
        ' subquery yields NULL, the comparison with 1 is not true, and the row is left out even
        ' when gikbn1 is 1.
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) "   '広域

        ' This range and the KBN filter apply to both branches of the OR above, because that OR is
        ' wrapped in its own parentheses.
        strSQL = strSQL & " and " & " tb1.HCD between 300 and 887 "
        ' KBN is text here. The value read back from each row is reused as the KBN condition in
        ' every JISY08KF712 lookup below.
        strSQL = strSQL & " and " & " tb1.KBN = '7113' "

        Try
            ' When no row matches, HasRows is false, the loop is skipped and the function returns
            ' True without writing anything.
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then

                ' Each row is read, computed and updated before the next one is read. If a later
                ' row fails, the UPDATEs already sent for earlier rows have been issued.
                While dr.Read
                    ' NENDO is held as a Date and goes into the 基礎率 lookup in its string form.
                    Dim ﾈﾝﾄﾞ As Date
                    Dim 区分コード As String
                    Dim J0011 As Decimal
                    Dim J0012 As Decimal
                    Dim J0015 As Decimal
                    Dim J0016 As Decimal
                    Dim J0017 As Decimal
                    ' The xx08/xx09 pairs (J1508 to J4509) are not columns of this row. They come
                    ' from JISY08KF712 and feed both the section totals and the stored copies.
                    Dim J1508 As Decimal
                    Dim J1509 As Decimal
                    Dim J0031 As Decimal
                    Dim J0032 As Decimal
                    Dim J0034 As Decimal
                    Dim J0035 As Decimal
                    Dim J0036 As Decimal
                    Dim J0037 As Decimal
                    Dim J2508 As Decimal
                    Dim J2509 As Decimal
                    Dim J0051 As Decimal
                    Dim J0052 As Decimal
                    Dim J0054 As Decimal
                    Dim J0055 As Decimal
                    Dim J0056 As Decimal
                    Dim J0057 As Decimal
                    Dim J0071 As Decimal
                    Dim J0072 As Decimal
                    Dim J0075 As Decimal
                    Dim J0076 As Decimal
                    Dim J3508 As Decimal
                    Dim J3509 As Decimal
                    Dim J0091 As Decimal
                    Dim J0092 As Decimal
                    Dim J0095 As Decimal
                    Dim J0096 As Decimal
                    Dim J4508 As Decimal
                    Dim J4509 As Decimal
                    Dim J0111 As Decimal
                    Dim J0112 As Decimal
                    Dim J0115 As Decimal
                    Dim J0116 As Decimal
                    Dim J0131 As Decimal
                    Dim J0132 As Decimal
                    Dim J0134 As Decimal
                    Dim J0135 As Decimal
                    Dim J0136 As Decimal
                    Dim J0141 As Decimal
                    Dim J0142 As Decimal
                    Dim J0145 As Decimal
                    Dim J0146 As Decimal
                    Dim J0147 As Decimal
                    Dim J0161 As Decimal
                    Dim J0162 As Decimal
                    Dim J0165 As Decimal
                    Dim J0166 As Decimal
                    Dim J0171 As Decimal
                    Dim J0172 As Decimal
                    Dim J0175 As Decimal
                    Dim J0176 As Decimal
                    Dim J0177 As Decimal
                    ' K variables hold the derived pairs, and each pair is written to two adjacent
                    ' target columns. For example, K10/K12 go to J0018/J0019, K78/K80 to
                    ' J0061/J0062, and K300/K320 to J0191/J0192.
                    Dim 基礎率 As Decimal
                    Dim K10 As Decimal
                    Dim K12 As Decimal
                    Dim K38 As Decimal
                    Dim K40 As Decimal
                    Dim K58 As Decimal
                    Dim K60 As Decimal
                    Dim K78 As Decimal
                    Dim K80 As Decimal
                    Dim K98 As Decimal
                    Dim K100 As Decimal
                    Dim K118 As Decimal
                    Dim K120 As Decimal
                    Dim K138 As Decimal
                    Dim K140 As Decimal
                    Dim K158 As Decimal
                    Dim K160 As Decimal
                    Dim K148 As Decimal
                    Dim K150 As Decimal
                    Dim K168 As Decimal
                    Dim K170 As Decimal
                    Dim K178 As Decimal
                    Dim K180 As Decimal
                    Dim K198 As Decimal
                    Dim K200 As Decimal
                    Dim K218 As Decimal
                    Dim K220 As Decimal
                    Dim K238 As Decimal
                    Dim K240 As Decimal
                    Dim K300 As Decimal
                    Dim K320 As Decimal

                    ' strSQL is reused for the UPDATE and reset for every row. The SELECT text is
                    ' no longer needed once the reader is executing.
                    strSQL = "UPDATE JISY08K7 SET "

                    ﾈﾝﾄﾞ = dr("tb1_NENDO")
                    区分コード = dr("tb1_KBN")
                    ' These reader values are converted to Decimal implicitly. A NULL in any of
                    ' these columns makes the conversion throw, which aborts the whole run through
                    ' the Catch block.
                    J0011 = dr("tb1_J0011")
                    J0012 = dr("tb1_J0012")
                    J0015 = dr("tb1_J0015")
                    J0016 = dr("tb1_J0016")
                    J0017 = dr("tb1_J0017")

                    ' Refer2 gets a table, a column, a WHERE text built from this row's NENDO,
                    ' TCD, HCD and KBN, and an empty last argument. The result is converted to
                    ' Decimal, so the lookup must yield something convertible.
                    J1508 = Refer2("JISY08KF712", "J1508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    J1509 = Refer2("JISY08KF712", "J1509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")

                    J0031 = dr("tb1_J0031")
                    J0032 = dr("tb1_J0032")
                    J0034 = dr("tb1_J0034")
                    J0035 = dr("tb1_J0035")
                    J0036 = dr("tb1_J0036")
                    J0037 = dr("tb1_J0037")

                    ' Same key as the J1508/J1509 lookups, now for the second-section pair.
                    J2508 = Refer2("JISY08KF712", "J2508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    J2509 = Refer2("JISY08KF712", "J2509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")

                    J0051 = dr("tb1_J0051")
                    J0052 = dr("tb1_J0052")
                    J0054 = dr("tb1_J0054")
                    J0055 = dr("tb1_J0055")
                    J0056 = dr("tb1_J0056")
                    J0057 = dr("tb1_J0057")
                    J0071 = dr("tb1_J0071")
                    J0072 = dr("tb1_J0072")
                    J0075 = dr("tb1_J0075")
                    J0076 = dr("tb1_J0076")

                    ' Third-section pair, looked up with the same key.
                    J3508 = Refer2("JISY08KF712", "J3508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    J3509 = Refer2("JISY08KF712", "J3509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")

                    J0091 = dr("tb1_J0091")
                    J0092 = dr("tb1_J0092")
                    J0095 = dr("tb1_J0095")
                    J0096 = dr("tb1_J0096")

                    J4508 = Refer2("JISY08KF712", "J4508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    J4509 = Refer2("JISY08KF712", "J4509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")

                    J0111 = dr("tb1_J0111")
                    J0112 = dr("tb1_J0112")
                    J0115 = dr("tb1_J0115")
                    J0116 = dr("tb1_J0116")
                    J0131 = dr("tb1_J0131")
                    J0132 = dr("tb1_J0132")
                    J0134 = dr("tb1_J0134")
                    J0135 = dr("tb1_J0135")
                    J0136 = dr("tb1_J0136")
                    J0141 = dr("tb1_J0141")
                    J0142 = dr("tb1_J0142")
                    J0145 = dr("tb1_J0145")
                    J0146 = dr("tb1_J0146")
                    J0147 = dr("tb1_J0147")
                    J0161 = dr("tb1_J0161")
                    J0162 = dr("tb1_J0162")
                    J0165 = dr("tb1_J0165")
                    J0166 = dr("tb1_J0166")
                    J0171 = dr("tb1_J0171")
                    J0172 = dr("tb1_J0172")
                    J0175 = dr("tb1_J0175")
                    J0176 = dr("tb1_J0176")
                    J0177 = dr("tb1_J0177")

                    基礎率 = _common.Round(Refer2("基礎率", "率", "年度 = '" & ﾈﾝﾄﾞ & "'" & " And " & "区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    'K10行目の計算 
                    K10 = If(dr("tb1_入力フラグ01") = 0, J0011 - J0015, dr("tb1_J0018"))
                    ' Section 01 pair. With flag 0, K10 = J0011 - J0015 and K12 = J0012 + J0017;
                    ' for example 1000 - 200 = 800 and 300 + 50 = 350. With any other flag, the
                    ' stored J0018/J0019 are taken unchanged and written back as they are.
                    K12 = If(dr("tb1_入力フラグ01") = 0, J0012 + J0017, dr("tb1_J0019"))

                    'K38行目の計算 
                    K38 = If(dr("tb1_入力フラグ02") = 0, J0031 - J0035, dr("tb1_J0038"))
                    ' With flag 0, K40 is 70% of K38 rounded down, minus J0034, plus J0037. For
                    ' example, K38 = 1234 gives 863.8, which rounds down to 863; with J0034 = 100
                    ' and J0037 = 20 that gives 783.
                    K40 = If(dr("tb1_入力フラグ02") = 0, _common.Round(((K38 * 7) / 10), 0, enmRoundType.ROUND_DOWN) - J0034 + J0037, dr("tb1_J0039"))

                    'K58行目の計算
                    K58 = If(dr("tb1_入力フラグ03") = 0, J0051 - J0055, dr("tb1_J0058"))
                    ' Section 03 follows the same 70%-rounded-down rule as section 02, using its
                    ' own columns J0051 to J0059.
                    K60 = If(dr("tb1_入力フラグ03") = 0, _common.Round(((K58 * 7) / 10), 0, enmRoundType.ROUND_DOWN) - J0054 + J0057, dr("tb1_J0059"))

                    'K78行目の計算
                    K78 = K10 + J1508 + K38 + J2508 + K58
                    ' The group total is recomputed whatever the flags are. Because K10, K38 and
                    ' K58 already reflect any kept manual values, those values flow into the total
                    ' together with J1508/J2508 (left side) and J1509/J2509 (right side).
                    K80 = K12 + J1509 + K40 + J2509 + K60

                    'K98行目の計算 
                    K98 = If(dr("tb1_入力フラグ04") = 0, J0071 - J0075, dr("tb1_J0078"))
                    ' Sections 04 to 06 take their second value straight from J0072, J0092 or
                    ' J0112, with no 70% rule or adjustment.
                    K100 = If(dr("tb1_入力フラグ04") = 0, J0072, dr("tb1_J0079"))
                    K118 = If(dr("tb1_入力フラグ05") = 0, J0091 - J0095, dr("tb1_J0098"))
                    K120 = If(dr("tb1_入力フラグ05") = 0, J0092, dr("tb1_J0099"))
                    K138 = If(dr("tb1_入力フラグ06") = 0, J0111 - J0115, dr("tb1_J0118"))
                    K140 = If(dr("tb1_入力フラグ06") = 0, J0112, dr("tb1_J0119"))

                    'K158行目の計算
                    K158 = K98 + J3508 + K118 + J4508 + K138
                    ' The second group total combines sections 04 to 06 with the third- and
                    ' fourth-section pairs from JISY08KF712.
                    K160 = K100 + J3509 + K120 + J4509 + K140

                    ' Section 07 is controlled by 入力フラグ07.
                    K148 = If(dr("tb1_入力フラグ07") = 0, J0131 - J0135, dr("tb1_J0138"))
                    ' K150 = floor(K148 × 0.7) - J0134 + floor(K148 × 基礎率), with each part rounded
                    ' down on its own. For example, K148 = 1000, 基礎率 = 0.12345678 and J0134 = 50
                    ' give 700 - 50 + 123 = 773.
                    K150 = If(dr("tb1_入力フラグ07") = 0, _common.Round(((K148 * 7) / 10), 0, enmRoundType.ROUND_DOWN) - J0134 + _common.Round((K148 * 基礎率), 0, enmRoundType.ROUND_DOWN), dr("tb1_J0139"))

                    ' Section 08 is controlled by 入力フラグ08 and uses the same subtract/add pattern
                    ' as section 01.
                    K168 = If(dr("tb1_入力フラグ08") = 0, J0141 - J0145, dr("tb1_J0148"))
                    K170 = If(dr("tb1_入力フラグ08") = 0, J0142 + J0147, dr("tb1_J0149"))

                    'K178行目の計算 
                    K178 = K148 + K168
                    ' This group totals only sections 07 and 08. No JISY08KF712 figures are added
                    ' here.
                    K180 = K150 + K170

                    ' Section 09 is controlled by 入力フラグ09.
                    K198 = If(dr("tb1_入力フラグ09") = 0, J0161 - J0165, dr("tb1_J0168"))
                    ' Here the 0.7 and 基礎率 are added first and rounded down once, unlike K150,
                    ' which rounds the two parts separately. The two methods can differ: with K =
                    ' 5 and a rate of 0.5, this gives 6, while separate rounding gives 3 + 2 = 5.
                    K200 = If(dr("tb1_入力フラグ09") = 0, _common.Round(K198 * (0.7 + 基礎率), 0, enmRoundType.ROUND_DOWN), dr("tb1_J0169"))
                    K218 = If(dr("tb1_入力フラグ10") = 0, J0171 - J0175, dr("tb1_J0178"))
                    ' Section 10 is controlled by 入力フラグ10 and uses the subtract/add pattern
                    ' without any rate.
                    K220 = If(dr("tb1_入力フラグ10") = 0, J0172 + J0177, dr("tb1_J0179"))

                    ' This group totals sections 09 and 10 only.
                    K238 = K198 + K218
                    K240 = K200 + K220

                    'K300行目の計算  
                    K300 = K78 + K158 + K178 + K238
                    ' The grand totals add the four group totals. They therefore include the
                    ' JISY08KF712 pairs counted in K78/K80 and K158/K160.
                    K320 = K80 + K160 + K180 + K240

                    ' The first SET item has no leading comma, and every later item starts with
                    ' one. Any new column must follow that pattern, or the statement breaks.
                    strSQL = strSQL & " J0001 = " & " " & 基礎率
                    ' The xx3 difference columns are always recomputed from four of the row's own
                    ' amounts, whatever the input flag. For example, 1000 - 300 - 200 - 50 = 450.
                    strSQL = strSQL & ",J0013 = " & " " & (J0011 - J0012 - J0015 - J0016)
                    strSQL = strSQL & ",J0018 = " & " " & (K10)
                    strSQL = strSQL & ",J0019 = " & " " & (K12)

                    ' J0021 to J0027 are copied from JISY08KF712 with one lookup per column. J0024
                    ' takes J1311, not a J15xx column, and J0025 to J0027 take J1504 to J1506.
                    strSQL = strSQL & ",J0021 = " & " " & Refer2("JISY08KF712", "J1501", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0022 = " & " " & Refer2("JISY08KF712", "J1502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0023 = " & " " & Refer2("JISY08KF712", "J1503", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0024 = " & " " & Refer2("JISY08KF712", "J1311", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0025 = " & " " & Refer2("JISY08KF712", "J1504", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0026 = " & " " & Refer2("JISY08KF712", "J1505", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0027 = " & " " & Refer2("JISY08KF712", "J1506", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    ' The same J1508/J1509 values used in K78/K80 are stored here, so the stored
                    ' detail matches what went into the totals.
                    strSQL = strSQL & ",J0028 = " & " " & J1508
                    strSQL = strSQL & ",J0029 = " & " " & J1509
                    strSQL = strSQL & ",J0033 = " & " " & (J0031 - J0032 - J0035 - J0036)
                    strSQL = strSQL & ",J0038 = " & " " & (K38)
                    strSQL = strSQL & ",J0039 = " & " " & (K40)
                    ' The second block mirrors the first: J2501 to J2503, then J2311 for J0044,
                    ' then J2504 to J2506.
                    strSQL = strSQL & ",J0041 = " & " " & Refer2("JISY08KF712", "J2501", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0042 = " & " " & Refer2("JISY08KF712", "J2502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0043 = " & " " & Refer2("JISY08KF712", "J2503", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0044 = " & " " & Refer2("JISY08KF712", "J2311", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0045 = " & " " & Refer2("JISY08KF712", "J2504", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0046 = " & " " & Refer2("JISY08KF712", "J2505", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0047 = " & " " & Refer2("JISY08KF712", "J2506", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0048 = " & " " & J2508
                    strSQL = strSQL & ",J0049 = " & " " & J2509
                    strSQL = strSQL & ",J0053 = " & " " & (J0051 - J0052 - J0055 - J0056)
                    strSQL = strSQL & ",J0058 = " & " " & (K58)
                    strSQL = strSQL & ",J0059 = " & " " & (K60)
                    ' The first group total goes to J0061/J0062, and J0063 is reset to 0 on every
                    ' run.
                    strSQL = strSQL & ",J0061 = " & " " & K78
                    strSQL = strSQL & ",J0062 = " & " " & K80
                    strSQL = strSQL & ",J0063 = " & " " & 0
                    strSQL = strSQL & ",J0073 = " & " " & (J0071 - J0072 - J0075 - J0076)
                    strSQL = strSQL & ",J0078 = " & " " & K98
                    strSQL = strSQL & ",J0079 = " & " " & K100
                    ' The third block has five lookups (J3501 to J3505) and no xx311 column. J0084
                    ' is not written.
                    strSQL = strSQL & ",J0081 = " & " " & Refer2("JISY08KF712", "J3501", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0082 = " & " " & Refer2("JISY08KF712", "J3502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0083 = " & " " & Refer2("JISY08KF712", "J3503", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0085 = " & " " & Refer2("JISY08KF712", "J3504", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0086 = " & " " & Refer2("JISY08KF712", "J3505", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0088 = " & " " & J3508
                    strSQL = strSQL & ",J0089 = " & " " & J3509
                    strSQL = strSQL & ",J0093 = " & " " & (J0091 - J0092 - J0095 - J0096)
                    strSQL = strSQL & ",J0098 = " & " " & (K118)
                    strSQL = strSQL & ",J0099 = " & " " & (K120)
                    ' The fourth block maps J4501 to J4505 onto J0101 to J0106, skipping J0104, in
                    ' the same way as the third block.
                    strSQL = strSQL & ",J0101 = " & " " & Refer2("JISY08KF712", "J4501", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0102 = " & " " & Refer2("JISY08KF712", "J4502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0103 = " & " " & Refer2("JISY08KF712", "J4503", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0105 = " & " " & Refer2("JISY08KF712", "J4504", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0106 = " & " " & Refer2("JISY08KF712", "J4505", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & 区分コード & "'", "")
                    strSQL = strSQL & ",J0108 = " & " " & J4508
                    strSQL = strSQL & ",J0109 = " & " " & J4509
                    strSQL = strSQL & ",J0113 = " & " " & (J0111 - J0112 - J0115 - J0116)
                    strSQL = strSQL & ",J0118 = " & " " & (K138)
                    strSQL = strSQL & ",J0119 = " & " " & (K140)
                    ' The second group total goes to J0121/J0122, and J0123 is reset to 0 on every
                    ' run.
                    strSQL = strSQL & ",J0121 = " & " " & K158
                    strSQL = strSQL & ",J0122 = " & " " & K160
                    strSQL = strSQL & ",J0123 = " & " " & 0
                    ' Sections 07 and 08 store their difference columns and pairs without any
                    ' JISY08KF712 figures.
                    strSQL = strSQL & ",J0133 = " & " " & (J0131 - J0132 - J0135 - J0136)
                    strSQL = strSQL & ",J0138 = " & " " & (K148)
                    strSQL = strSQL & ",J0139 = " & " " & (K150)
                    strSQL = strSQL & ",J0143 = " & " " & (J0141 - J0142 - J0145 - J0146)
                    strSQL = strSQL & ",J0148 = " & " " & (K168)
                    strSQL = strSQL & ",J0149 = " & " " & (K170)
                    ' The sections 07/08 total is stored in J0151/J0152.
                    strSQL = strSQL & ",J0151 = " & " " & K178
                    strSQL = strSQL & ",J0152 = " & " " & K180
                    strSQL = strSQL & ",J0163 = " & " " & (J0161 - J0162 - J0165 - J0166)
                    strSQL = strSQL & ",J0168 = " & " " & K198
                    strSQL = strSQL & ",J0169 = " & " " & K200
                    strSQL = strSQL & ",J0173 = " & " " & (J0171 - J0172 - J0175 - J0176)
                    strSQL = strSQL & ",J0178 = " & " " & (K218)
                    strSQL = strSQL & ",J0179 = " & " " & (K220)
                    ' The sections 09/10 total is stored in J0181/J0182, and the grand totals
                    ' follow in J0191/J0192.
                    strSQL = strSQL & ",J0181 = " & " " & K238
                    strSQL = strSQL & ",J0182 = " & " " & K240
                    strSQL = strSQL & ",J0191 = " & " " & K300
                    strSQL = strSQL & ",J0192 = " & " " & K320
                    ' J0193 is the ratio of the grand totals, rounded to 8 places; K300 = 2000 and
                    ' K320 = 1500 give 0.75. The If operator evaluates only the chosen branch, so
                    ' no division happens when K300 is 0, and 0 is stored instead.
                    strSQL = strSQL & ",J0193 = " & " " & (If(K300 = 0, 0, _common.Round(K320 / K300, 8, enmRoundType.ROUND_OFF)))

                    ' PKSEQ from the row being read targets exactly the row whose values were used
                    ' in the calculation.
                    strSQL = strSQL & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The UPDATE for this row is sent immediately, before the next row is read.
                    _database.ExecuteSql(strSQL)

                End While

            End If

            ' Reached after the loop ends, and also when no rows matched.
            J070113更 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name so the failing step can be located.
            Throw New Exception("J070113更 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure. dr is still Nothing only if ExecuteSql2 itself
            ' threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
