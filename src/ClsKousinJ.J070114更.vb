' Recalculates one set of summary rows in table JISY08K7 and writes the results back to each row.
' A single SELECT picks rows for the current FiscalYear, PrefectureNumber and KBN '7114', filtered
' by the gikbn1 mode. For each row, the loop reads the stored amounts and fetches matching figures
' from JISY08KF712 and a rate from 基礎率, both through Refer2. It then works out the subtotals, the
' group totals, the grand totals and a ratio, and issues one UPDATE keyed by PKSEQ. Where a
' subtotal pair's 入力フラグ is nonzero, the stored values are kept instead of being recomputed.
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses the selection mode (0 or 1). It is written into the SQL as a literal, so any
    ''' other value matches no rows and the method returns True without updating anything. Callers
    ''' get True or an exception; the False default is never returned, because every failure is
    ''' rethrown.
    ''' </summary>
    Public Function J070114更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes it.
        Dim ObjectDataReader As OdbcDataReader = Nothing
        ' Becomes True only after every selected row has been processed without an exception.
        Dim Result As Boolean = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only by those
        ' aliases. Renaming an alias here means changing every matching ObjectDataReader.Item call
        ' below.
        Dim StrSql As String = "select "
        StrSql &= " tb1.PKSEQ as tb1_PKSEQ"
        StrSql &= ",tb1.NENDO as tb1_NENDO"
        StrSql &= ",tb1.TUKI as tb1_TUKI"
        StrSql &= ",tb1.TCD as tb1_TCD"
        StrSql &= ",tb1.HCD as tb1_HCD"
        StrSql &= ",tb1.DIV as tb1_DIV"
        StrSql &= ",tb1.KBN as tb1_KBN"
        StrSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        StrSql &= ",tb1.J0001 as tb1_J0001"
        StrSql &= ",tb1.J0011 as tb1_J0011"
        StrSql &= ",tb1.J0012 as tb1_J0012"
        StrSql &= ",tb1.J0013 as tb1_J0013"
        StrSql &= ",tb1.J0014 as tb1_J0014"
        StrSql &= ",tb1.J0015 as tb1_J0015"
        StrSql &= ",tb1.J0016 as tb1_J0016"
        StrSql &= ",tb1.J0017 as tb1_J0017"
        StrSql &= ",tb1.J0018 as tb1_J0018"
        StrSql &= ",tb1.J0019 as tb1_J0019"
        StrSql &= ",tb1.J0021 as tb1_J0021"
        StrSql &= ",tb1.J0022 as tb1_J0022"
        StrSql &= ",tb1.J0023 as tb1_J0023"
        StrSql &= ",tb1.J0024 as tb1_J0024"
        StrSql &= ",tb1.J0025 as tb1_J0025"
        StrSql &= ",tb1.J0026 as tb1_J0026"
        StrSql &= ",tb1.J0027 as tb1_J0027"
        StrSql &= ",tb1.J0028 as tb1_J0028"
        StrSql &= ",tb1.J0029 as tb1_J0029"
        StrSql &= ",tb1.J0031 as tb1_J0031"
        StrSql &= ",tb1.J0032 as tb1_J0032"
        StrSql &= ",tb1.J0033 as tb1_J0033"
        StrSql &= ",tb1.J0034 as tb1_J0034"
        StrSql &= ",tb1.J0035 as tb1_J0035"
        StrSql &= ",tb1.J0036 as tb1_J0036"
        StrSql &= ",tb1.J0037 as tb1_J0037"
        StrSql &= ",tb1.J0038 as tb1_J0038"
        StrSql &= ",tb1.J0039 as tb1_J0039"
        StrSql &= ",tb1.J0041 as tb1_J0041"
        StrSql &= ",tb1.J0042 as tb1_J0042"
        StrSql &= ",tb1.J0043 as tb1_J0043"
        StrSql &= ",tb1.J0044 as tb1_J0044"
        StrSql &= ",tb1.J0045 as tb1_J0045"
        StrSql &= ",tb1.J0046 as tb1_J0046"
        StrSql &= ",tb1.J0047 as tb1_J0047"
        StrSql &= ",tb1.J0048 as tb1_J0048"
        StrSql &= ",tb1.J0049 as tb1_J0049"
        StrSql &= ",tb1.J0051 as tb1_J0051"
        StrSql &= ",tb1.J0052 as tb1_J0052"
        StrSql &= ",tb1.J0053 as tb1_J0053"
        StrSql &= ",tb1.J0054 as tb1_J0054"
        StrSql &= ",tb1.J0055 as tb1_J0055"
        StrSql &= ",tb1.J0056 as tb1_J0056"
        StrSql &= ",tb1.J0057 as tb1_J0057"
        StrSql &= ",tb1.J0058 as tb1_J0058"
        StrSql &= ",tb1.J0059 as tb1_J0059"
        StrSql &= ",tb1.J0061 as tb1_J0061"
        StrSql &= ",tb1.J0062 as tb1_J0062"
        StrSql &= ",tb1.J0063 as tb1_J0063"
        StrSql &= ",tb1.J0071 as tb1_J0071"
        StrSql &= ",tb1.J0072 as tb1_J0072"
        StrSql &= ",tb1.J0073 as tb1_J0073"
        StrSql &= ",tb1.J0075 as tb1_J0075"
        StrSql &= ",tb1.J0076 as tb1_J0076"
        StrSql &= ",tb1.J0078 as tb1_J0078"
        StrSql &= ",tb1.J0079 as tb1_J0079"
        StrSql &= ",tb1.J0081 as tb1_J0081"
        StrSql &= ",tb1.J0082 as tb1_J0082"
        StrSql &= ",tb1.J0083 as tb1_J0083"
        StrSql &= ",tb1.J0085 as tb1_J0085"
        StrSql &= ",tb1.J0086 as tb1_J0086"
        StrSql &= ",tb1.J0088 as tb1_J0088"
        StrSql &= ",tb1.J0089 as tb1_J0089"
        StrSql &= ",tb1.J0091 as tb1_J0091"
        StrSql &= ",tb1.J0092 as tb1_J0092"
        StrSql &= ",tb1.J0093 as tb1_J0093"
        StrSql &= ",tb1.J0095 as tb1_J0095"
        StrSql &= ",tb1.J0096 as tb1_J0096"
        StrSql &= ",tb1.J0098 as tb1_J0098"
        StrSql &= ",tb1.J0099 as tb1_J0099"
        StrSql &= ",tb1.J0101 as tb1_J0101"
        StrSql &= ",tb1.J0102 as tb1_J0102"
        StrSql &= ",tb1.J0103 as tb1_J0103"
        StrSql &= ",tb1.J0105 as tb1_J0105"
        StrSql &= ",tb1.J0106 as tb1_J0106"
        StrSql &= ",tb1.J0108 as tb1_J0108"
        StrSql &= ",tb1.J0109 as tb1_J0109"
        StrSql &= ",tb1.J0111 as tb1_J0111"
        StrSql &= ",tb1.J0112 as tb1_J0112"
        StrSql &= ",tb1.J0113 as tb1_J0113"
        StrSql &= ",tb1.J0115 as tb1_J0115"
        StrSql &= ",tb1.J0116 as tb1_J0116"
        StrSql &= ",tb1.J0118 as tb1_J0118"
        StrSql &= ",tb1.J0119 as tb1_J0119"
        StrSql &= ",tb1.J0121 as tb1_J0121"
        StrSql &= ",tb1.J0122 as tb1_J0122"
        StrSql &= ",tb1.J0123 as tb1_J0123"
        StrSql &= ",tb1.J0131 as tb1_J0131"
        StrSql &= ",tb1.J0132 as tb1_J0132"
        StrSql &= ",tb1.J0133 as tb1_J0133"
        StrSql &= ",tb1.J0134 as tb1_J0134"
        StrSql &= ",tb1.J0135 as tb1_J0135"
        StrSql &= ",tb1.J0136 as tb1_J0136"
        StrSql &= ",tb1.J0137 as tb1_J0137"
        StrSql &= ",tb1.J0138 as tb1_J0138"
        StrSql &= ",tb1.J0139 as tb1_J0139"
        StrSql &= ",tb1.J0141 as tb1_J0141"
        StrSql &= ",tb1.J0142 as tb1_J0142"
        StrSql &= ",tb1.J0143 as tb1_J0143"
        StrSql &= ",tb1.J0144 as tb1_J0144"
        StrSql &= ",tb1.J0145 as tb1_J0145"
        StrSql &= ",tb1.J0146 as tb1_J0146"
        StrSql &= ",tb1.J0147 as tb1_J0147"
        StrSql &= ",tb1.J0148 as tb1_J0148"
        StrSql &= ",tb1.J0149 as tb1_J0149"
        StrSql &= ",tb1.J0151 as tb1_J0151"
        StrSql &= ",tb1.J0152 as tb1_J0152"
        StrSql &= ",tb1.J0161 as tb1_J0161"
        StrSql &= ",tb1.J0162 as tb1_J0162"
        StrSql &= ",tb1.J0163 as tb1_J0163"
        StrSql &= ",tb1.J0165 as tb1_J0165"
        StrSql &= ",tb1.J0166 as tb1_J0166"
        StrSql &= ",tb1.J0167 as tb1_J0167"
        StrSql &= ",tb1.J0168 as tb1_J0168"
        StrSql &= ",tb1.J0169 as tb1_J0169"
        StrSql &= ",tb1.J0171 as tb1_J0171"
        StrSql &= ",tb1.J0172 as tb1_J0172"
        StrSql &= ",tb1.J0173 as tb1_J0173"
        StrSql &= ",tb1.J0175 as tb1_J0175"
        StrSql &= ",tb1.J0176 as tb1_J0176"
        StrSql &= ",tb1.J0177 as tb1_J0177"
        StrSql &= ",tb1.J0178 as tb1_J0178"
        StrSql &= ",tb1.J0179 as tb1_J0179"
        StrSql &= ",tb1.J0181 as tb1_J0181"
        StrSql &= ",tb1.J0182 as tb1_J0182"
        StrSql &= ",tb1.J0191 as tb1_J0191"
        StrSql &= ",tb1.J0192 as tb1_J0192"
        StrSql &= ",tb1.J0193 as tb1_J0193"
        ' 入力フラグ01 through 入力フラグ10 each control one pair of subtotal columns in the loop. When a
        ' flag is 0, the pair is recomputed; otherwise the stored pair is written back unchanged.
        StrSql &= ",tb1.入力フラグ01 as tb1_入力フラグ01"
        StrSql &= ",tb1.入力フラグ02 as tb1_入力フラグ02"
        StrSql &= ",tb1.入力フラグ03 as tb1_入力フラグ03"
        StrSql &= ",tb1.入力フラグ04 as tb1_入力フラグ04"
        StrSql &= ",tb1.入力フラグ05 as tb1_入力フラグ05"
        StrSql &= ",tb1.入力フラグ06 as tb1_入力フラグ06"
        StrSql &= ",tb1.入力フラグ07 as tb1_入力フラグ07"
        StrSql &= ",tb1.入力フラグ08 as tb1_入力フラグ08"
        StrSql &= ",tb1.入力フラグ09 as tb1_入力フラグ09"
        StrSql &= ",tb1.入力フラグ10 as tb1_入力フラグ10"

        ' The same table is read here and updated inside the loop, so each row's new values depend
        ' only on its own stored columns and on the lookup tables.
        StrSql &= " from JISY08K7 as tb1"

        ' NENDO is compared as a quoted string, while TCD and HCD are compared as unquoted
        ' numbers, so those columns must accept numeric literals.
        StrSql &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        StrSql &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        StrSql &= " and  ("
        ' Mode 0: the SQL evaluates the literal comparison, for example "0 = 0", so only rows
        ' whose HCD equals InsurerNumber qualify.
        StrSql &= "(tb1.HCD =  " & InsurerNumber.Tostring & "  and   " & gikbn1.tostring & " = 0)"
        ' Mode 1: a row qualifies when its 保険者マスタ row for the same TCD and HCD has SEL = 1. If no
        ' master row exists, the subquery yields NULL, the comparison is not true, and the row is
        ' excluded.
        StrSql &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.tostring & "= 1)"
        StrSql &= ") "
        ' This range check is combined with AND, so it limits both modes. Between is inclusive, so
        ' 300 and 887 themselves qualify.
        StrSql &= " and  tb1.HCD between 300 and 887 "
        ' Only rows with KBN '7114' are read. The same KBN value is then passed into every
        ' JISY08KF712 lookup for the row.
        StrSql &= " and  tb1.KBN = '7114' "

        Try

            '基礎集計表７１
            ObjectDataReader = _database.ExecuteSql2(StrSql)
            ' With no matching rows, the loop is skipped and the method still returns True.
            If ObjectDataReader.HasRows Then
                ' Each iteration reads one row, computes its values, and sends its UPDATE before
                ' the next row is read. The statements are therefore issued while this reader is
                ' still open.
                While ObjectDataReader.Read
                    ' Unlike the JISY08KF712 lookups, which embed the raw NENDO value, the 基礎率
                    ' lookup embeds this Date variable. Its condition text is therefore VB's
                    ' Date-to-String conversion of this value.
                    Dim tb1_NENDO As Date = CType(ObjectDataReader.Item("tb1_NENDO"), Date)
                    Dim tb1_KBN As String = ObjectDataReader.Item("tb1_KBN")

                    ' These implicit conversions to Decimal throw if a column holds NULL. That
                    ' exception stops the loop at that row and is rethrown with the method name
                    ' prefixed.
                    Dim tb1_J0011 As Decimal = ObjectDataReader.Item("tb1_J0011")
                    Dim tb1_J0012 As Decimal = ObjectDataReader.Item("tb1_J0012")
                    Dim tb1_J0015 As Decimal = ObjectDataReader.Item("tb1_J0015")
                    Dim tb1_J0016 As Decimal = ObjectDataReader.Item("tb1_J0016")
                    Dim tb1_J0017 As Decimal = ObjectDataReader.Item("tb1_J0017")

                    ' J1508 and J1509 come from the JISY08KF712 row with the same NENDO, TCD, HCD
                    ' and KBN. They are added into JA1 and JA2 and also copied unchanged into
                    ' J0028 and J0029.
                    Dim tb1_J1508 As Decimal = Refer2("JISY08KF712", "J1508", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J1509 As Decimal = Refer2("JISY08KF712", "J1509", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0031 As Decimal = ObjectDataReader.Item("tb1_J0031")
                    Dim tb1_J0032 As Decimal = ObjectDataReader.Item("tb1_J0032")

                    Dim tb1_J0034 As Decimal = ObjectDataReader.Item("tb1_J0034")
                    Dim tb1_J0035 As Decimal = ObjectDataReader.Item("tb1_J0035")
                    Dim tb1_J0036 As Decimal = ObjectDataReader.Item("tb1_J0036")
                    Dim tb1_J0037 As Decimal = ObjectDataReader.Item("tb1_J0037")
                    ' J2508 and J2509 come from the same lookup key. They are added into JA1 and
                    ' JA2 and copied into J0048 and J0049.
                    Dim tb1_J2508 As Decimal = Refer2("JISY08KF712", "J2508", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J2509 As Decimal = Refer2("JISY08KF712", "J2509", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0051 As Decimal = ObjectDataReader.Item("tb1_J0051")
                    Dim tb1_J0052 As Decimal = ObjectDataReader.Item("tb1_J0052")
                    Dim tb1_J0054 As Decimal = ObjectDataReader.Item("tb1_J0054")
                    Dim tb1_J0055 As Decimal = ObjectDataReader.Item("tb1_J0055")
                    Dim tb1_J0056 As Decimal = ObjectDataReader.Item("tb1_J0056")
                    Dim tb1_J0057 As Decimal = ObjectDataReader.Item("tb1_J0057")

                    Dim tb1_J0071 As Decimal = ObjectDataReader.Item("tb1_J0071")
                    Dim tb1_J0072 As Decimal = ObjectDataReader.Item("tb1_J0072")
                    Dim tb1_J0075 As Decimal = ObjectDataReader.Item("tb1_J0075")
                    Dim tb1_J0076 As Decimal = ObjectDataReader.Item("tb1_J0076")

                    ' J3508 and J3509 feed JC1 and JC2 and are copied into J0088 and J0089.
                    Dim tb1_J3508 As Decimal = Refer2("JISY08KF712", "J3508", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J3509 As Decimal = Refer2("JISY08KF712", "J3509", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0091 As Decimal = ObjectDataReader.Item("tb1_J0091")
                    Dim tb1_J0092 As Decimal = ObjectDataReader.Item("tb1_J0092")
                    Dim tb1_J0095 As Decimal = ObjectDataReader.Item("tb1_J0095")
                    Dim tb1_J0096 As Decimal = ObjectDataReader.Item("tb1_J0096")
                    ' J4508 and J4509 also feed JC1 and JC2 and are copied into J0108 and J0109.
                    Dim tb1_J4508 As Decimal = Refer2("JISY08KF712", "J4508", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J4509 As Decimal = Refer2("JISY08KF712", "J4509", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0111 As Decimal = ObjectDataReader.Item("tb1_J0111")
                    Dim tb1_J0112 As Decimal = ObjectDataReader.Item("tb1_J0112")
                    Dim tb1_J0115 As Decimal = ObjectDataReader.Item("tb1_J0115")
                    Dim tb1_J0116 As Decimal = ObjectDataReader.Item("tb1_J0116")

                    Dim tb1_J0131 As Decimal = ObjectDataReader.Item("tb1_J0131")
                    Dim tb1_J0132 As Decimal = ObjectDataReader.Item("tb1_J0132")
                    Dim tb1_J0134 As Decimal = ObjectDataReader.Item("tb1_J0134")
                    Dim tb1_J0135 As Decimal = ObjectDataReader.Item("tb1_J0135")
                    Dim tb1_J0136 As Decimal = ObjectDataReader.Item("tb1_J0136")

                    Dim tb1_J0141 As Decimal = ObjectDataReader.Item("tb1_J0141")
                    Dim tb1_J0142 As Decimal = ObjectDataReader.Item("tb1_J0142")

                    Dim tb1_J0145 As Decimal = ObjectDataReader.Item("tb1_J0145")
                    Dim tb1_J0146 As Decimal = ObjectDataReader.Item("tb1_J0146")
                    Dim tb1_J0147 As Decimal = ObjectDataReader.Item("tb1_J0147")

                    Dim tb1_J0161 As Decimal = ObjectDataReader.Item("tb1_J0161")
                    Dim tb1_J0162 As Decimal = ObjectDataReader.Item("tb1_J0162")

                    Dim tb1_J0165 As Decimal = ObjectDataReader.Item("tb1_J0165")
                    Dim tb1_J0166 As Decimal = ObjectDataReader.Item("tb1_J0166")

                    Dim tb1_J0171 As Decimal = ObjectDataReader.Item("tb1_J0171")
                    Dim tb1_J0172 As Decimal = ObjectDataReader.Item("tb1_J0172")

                    Dim tb1_J0175 As Decimal = ObjectDataReader.Item("tb1_J0175")
                    Dim tb1_J0176 As Decimal = ObjectDataReader.Item("tb1_J0176")
                    Dim tb1_J0177 As Decimal = ObjectDataReader.Item("tb1_J0177")

                    ' The rate depends only on the row's year, so every row with the same NENDO
                    ' gets the same value. It is used in J0139 and J0169 and is stored in J0001.
                    Dim RitsuAge As Decimal = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", "") 'A勤務率計算用率

                    ' If flag 01 is 0, J0018 = J0011 − J0015; for example, 1200 − 200 = 1000.
                    ' Otherwise the stored J0018 is kept.
                    Dim tb1_J0018 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ01") = 0, tb1_J0011 - tb1_J0015, ObjectDataReader.Item("tb1_J0018")) '小計a
                    ' On recompute, J0019 = J0012 + J0017, and it is paired with J0018 under the
                    ' same flag.
                    Dim tb1_J0019 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ01") = 0, tb1_J0012 + tb1_J0017, ObjectDataReader.Item("tb1_J0019")) '小計a

                    Dim tb1_J0038 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ02") = 0, tb1_J0031 - tb1_J0035, ObjectDataReader.Item("tb1_J0038")) '小計b
                    ' The recompute uses J0038 from the line above, so that line must stay first.
                    ' For example, J0031 = 1000 and J0035 = 150 give J0038 = 850. Then 850 × 7 /
                    ' 10 = 595 after rounding down, and with J0034 = 40 and J0037 = 10 the result
                    ' is 595 − 40 + 10 = 565.
                    Dim tb1_J0039 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ02") = 0, (_common.Round(tb1_J0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - tb1_J0034) + tb1_J0037, ObjectDataReader.Item("tb1_J0039")) '小計b

                    Dim tb1_J0058 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ03") = 0, tb1_J0051 - tb1_J0055, ObjectDataReader.Item("tb1_J0058")) '小計c
                    ' Same shape as J0039, applied to the J005x columns under flag 03.
                    Dim tb1_J0059 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ03") = 0, (_common.Round(tb1_J0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - tb1_J0054) + tb1_J0057, ObjectDataReader.Item("tb1_J0059")) '小計c

                    ' JA1 adds the three stored or recomputed subtotals and the two looked-up
                    ' J1508 and J2508 values. For example, 1000 + 5 + 850 + 7 + 0 = 1862.
                    Dim tb1_JA1 As Decimal = tb1_J0018 + tb1_J1508 + tb1_J0038 + tb1_J2508 + tb1_J0058
                    Dim tb1_JA2 As Decimal = tb1_J0019 + tb1_J1509 + tb1_J0039 + tb1_J2509 + tb1_J0059

                    ' Unlike the a-block and b-block pairs, J0079 on recompute is simply J0072,
                    ' with no addition.
                    Dim tb1_J0078 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ04") = 0, tb1_J0071 - tb1_J0075, ObjectDataReader.Item("tb1_J0078")) '小計c
                    Dim tb1_J0079 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ04") = 0, tb1_J0072, ObjectDataReader.Item("tb1_J0079")) '小計c

                    Dim tb1_J0098 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ05") = 0, tb1_J0091 - tb1_J0095, ObjectDataReader.Item("tb1_J0098")) '小計c
                    Dim tb1_J0099 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ05") = 0, tb1_J0092, ObjectDataReader.Item("tb1_J0099")) '小計c

                    Dim tb1_J0118 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ06") = 0, tb1_J0111 - tb1_J0115, ObjectDataReader.Item("tb1_J0118")) '小計c
                    Dim tb1_J0119 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ06") = 0, tb1_J0112, ObjectDataReader.Item("tb1_J0119")) '小計c

                    ' JC1 and JC2 combine flags 04–06 with the J35xx and J45xx lookups, in the
                    ' same pattern as JA1 and JA2.
                    Dim tb1_JC1 As Decimal = tb1_J0078 + tb1_J3508 + tb1_J0098 + tb1_J4508 + tb1_J0118
                    Dim tb1_JC2 As Decimal = tb1_J0079 + tb1_J3509 + tb1_J0099 + tb1_J4509 + tb1_J0119

                    Dim tb1_J0138 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ07") = 0, tb1_J0131 - tb1_J0135, ObjectDataReader.Item("tb1_J0138")) '小計c
                    ' Two separate round-downs are added: 70% of J0138 and J0138 × RitsuAge. For
                    ' example, J0138 = 1000, RitsuAge = 0.05 and J0134 = 30 give 700 − 30 + 50 =
                    ' 720.
                    Dim tb1_J0139 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ07") = 0, _common.Round(tb1_J0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - tb1_J0134 + _common.Round(tb1_J0138 * RitsuAge, 0, enmRoundType.ROUND_DOWN), ObjectDataReader.Item("tb1_J0139")) '小計c  'A勤務率計算用率

                    Dim tb1_J0148 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ08") = 0, tb1_J0141 - tb1_J0145, ObjectDataReader.Item("tb1_J0148")) '小計c
                    ' On recompute, J0149 = J0142 + J0147 under flag 08.
                    Dim tb1_J0149 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ08") = 0, tb1_J0142 + tb1_J0147, ObjectDataReader.Item("tb1_J0149")) '小計c

                    ' JD1 sums the first columns of the flag 07 and 08 pairs, and JE1 sums the
                    ' second columns. These are stored in J0151 and J0152.
                    Dim tb1_JD1 As Decimal = tb1_J0138 + tb1_J0148
                    Dim tb1_JE1 As Decimal = tb1_J0139 + tb1_J0149

                    Dim tb1_J0168 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ09") = 0, tb1_J0161 - tb1_J0165, ObjectDataReader.Item("tb1_J0168")) '小計c
                    ' The literal 0.7 is a Double, so this product is computed in Double and
                    ' rounded down only once. That can give one more than the two-step form used
                    ' for J0139: for J0168 = 19 and RitsuAge = 0.05, 19 × 0.75 = 14.25 gives 14
                    ' here, while 13.3 and 0.95 give 13 + 0 there.
                    Dim tb1_J0169 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ09") = 0, _common.Round(tb1_J0168 * (0.7 + RitsuAge), 0, enmRoundType.ROUND_DOWN), ObjectDataReader.Item("tb1_J0169")) 'A勤務率計算用率

                    Dim tb1_J0178 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ10") = 0, tb1_J0171 - tb1_J0175, ObjectDataReader.Item("tb1_J0178")) '小計c
                    ' On recompute, J0179 = J0172 + J0177 under flag 10.
                    Dim tb1_J0179 As Decimal = If(ObjectDataReader.Item("tb1_入力フラグ10") = 0, tb1_J0172 + tb1_J0177, ObjectDataReader.Item("tb1_J0179")) '小計c

                    ' JF1 and JF2 total the flag 09 and 10 pairs and are stored in J0181 and
                    ' J0182.
                    Dim tb1_JF1 As Decimal = tb1_J0168 + tb1_J0178
                    Dim tb1_JF2 As Decimal = tb1_J0169 + tb1_J0179

                    ' The grand totals combine all four groups. JF_1 adds the first-column totals,
                    ' and JF_2 adds JA2, JC2, JE1 and JF2.
                    Dim tb1_JF_1 As Decimal = tb1_JA1 + tb1_JC1 + tb1_JD1 + tb1_JF1
                    Dim tb1_JF_2 As Decimal = tb1_JA2 + tb1_JC2 + tb1_JE1 + tb1_JF2

                    ' The statement is built by concatenating values, so every value below is
                    ' inserted as literal SQL text.
                    Dim strupdate As String = "UPDATE JISY08K7 SET "
                    ' The looked-up rate is saved on the row, next to the subtotals that used it.
                    strupdate &= " J0001 =  " & RitsuAge
                    ' In VB, subtraction binds tighter than &, so the difference is computed
                    ' before it is appended. For example, 500 − 100 − 50 − 30 = 320. J0013 and the
                    ' similar difference columns are always recomputed and ignore the input flags.
                    strupdate &= ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    strupdate &= ",J0018 =  " & tb1_J0018
                    strupdate &= ",J0019 =  " & tb1_J0019
                    ' J0021 through J0027 are copied straight from JISY08KF712 columns J1501
                    ' through J1506 and J1311. They do not enter any total.
                    strupdate &= ",J0021 =  " & Refer2("JISY08KF712", "J1501", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0022 =  " & Refer2("JISY08KF712", "J1502", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0023 =  " & Refer2("JISY08KF712", "J1503", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0024 =  " & Refer2("JISY08KF712", "J1311", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0025 =  " & Refer2("JISY08KF712", "J1504", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0026 =  " & Refer2("JISY08KF712", "J1505", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0027 =  " & Refer2("JISY08KF712", "J1506", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    ' These write back the same values already added into JA1 and JA2, so the
                    ' stored columns and the totals agree.
                    strupdate &= ",J0028 =  " & tb1_J1508
                    strupdate &= ",J0029 =  " & tb1_J1509
                    strupdate &= ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    strupdate &= ",J0038 =  " & tb1_J0038
                    strupdate &= ",J0039 =  " & tb1_J0039
                    strupdate &= ",J0041 =  " & Refer2("JISY08KF712", "J2501", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0042 =  " & Refer2("JISY08KF712", "J2502", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0043 =  " & Refer2("JISY08KF712", "J2503", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0044 =  " & Refer2("JISY08KF712", "J2311", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0045 =  " & Refer2("JISY08KF712", "J2504", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0046 =  " & Refer2("JISY08KF712", "J2505", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0047 =  " & Refer2("JISY08KF712", "J2506", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0048 =  " & tb1_J2508
                    strupdate &= ",J0049 =  " & tb1_J2509
                    strupdate &= ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    strupdate &= ",J0058 =  " & tb1_J0058
                    strupdate &= ",J0059 =  " & tb1_J0059
                    ' The JA totals are stored as computed above. J0063 is always reset to zero.
                    strupdate &= ",J0061 =  " & tb1_JA1
                    strupdate &= ",J0062 =  " & tb1_JA2
                    ' A literal 0 is written, whatever the column held before.
                    strupdate &= ",J0063 =  " & 0
                    strupdate &= ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    strupdate &= ",J0078 =  " & tb1_J0078
                    strupdate &= ",J0079 =  " & tb1_J0079
                    strupdate &= ",J0081 =  " & Refer2("JISY08KF712", "J3501", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0082 =  " & Refer2("JISY08KF712", "J3502", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0083 =  " & Refer2("JISY08KF712", "J3503", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0085 =  " & Refer2("JISY08KF712", "J3504", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0086 =  " & Refer2("JISY08KF712", "J3505", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0088 =  " & tb1_J3508
                    strupdate &= ",J0089 =  " & tb1_J3509
                    strupdate &= ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    strupdate &= ",J0098 =  " & tb1_J0098
                    strupdate &= ",J0099 =  " & tb1_J0099
                    strupdate &= ",J0101 =  " & Refer2("JISY08KF712", "J4501", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0102 =  " & Refer2("JISY08KF712", "J4502", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0103 =  " & Refer2("JISY08KF712", "J4503", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0105 =  " & Refer2("JISY08KF712", "J4504", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0106 =  " & Refer2("JISY08KF712", "J4505", "NENDO = '" & ObjectDataReader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & ObjectDataReader.Item("tb1_TCD") & " And " & "HCD" & " = " & ObjectDataReader.Item("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strupdate &= ",J0108 =  " & tb1_J4508
                    strupdate &= ",J0109 =  " & tb1_J4509
                    strupdate &= ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    strupdate &= ",J0118 =  " & tb1_J0118
                    strupdate &= ",J0119 =  " & tb1_J0119
                    ' The JC totals go to J0121 and J0122, and J0123 is always set to 0, in the
                    ' same pattern as J0061 through J0063.
                    strupdate &= ",J0121 =  " & tb1_JC1
                    strupdate &= ",J0122 =  " & tb1_JC2
                    strupdate &= ",J0123 =  " & 0
                    ' This difference uses J0132 and J0136, which the flag 07 subtotals never
                    ' read.
                    strupdate &= ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    strupdate &= ",J0138 =  " & tb1_J0138
                    strupdate &= ",J0139 =  " & tb1_J0139
                    strupdate &= ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    strupdate &= ",J0148 =  " & tb1_J0148
                    strupdate &= ",J0149 =  " & tb1_J0149
                    ' JE1 is written to J0152, the second column of this group.
                    strupdate &= ",J0151 =  " & tb1_JD1
                    strupdate &= ",J0152 =  " & tb1_JE1
                    strupdate &= ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    strupdate &= ",J0168 =  " & tb1_J0168
                    strupdate &= ",J0169 =  " & tb1_J0169
                    strupdate &= ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    strupdate &= ",J0178 =  " & tb1_J0178
                    strupdate &= ",J0179 =  " & tb1_J0179
                    strupdate &= ",J0181 =  " & tb1_JF1
                    strupdate &= ",J0182 =  " & tb1_JF2
                    ' The grand totals are stored next to the ratio computed from them.
                    strupdate &= ",J0191 =  " & tb1_JF_1
                    strupdate &= ",J0192 =  " & tb1_JF_2
                    ' The zero guard prevents division by zero: if JF_1 is 0, J0193 is 0.
                    ' Otherwise J0193 is JF_2 / JF_1 rounded to 8 decimal places with ROUND_OFF;
                    ' for example, 1 / 4 is 0.25.
                    strupdate &= ",J0193 =  " & If(tb1_JF_1 = 0, 0, _common.Round(tb1_JF_2 / tb1_JF_1, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ is the row's key taken from the select, so each UPDATE changes only
                    ' the row just read.
                    strupdate += " where PKSEQ = " & ObjectDataReader.Item("tb1_PKSEQ") & ";"
                    ' The update runs for each row before the loop moves on. An exception here
                    ' stops processing of the remaining rows.
                    _database.ExecuteSql(strupdate)

                End While
            End If


            ' Reached only after the loop ends normally, including when no rows were selected.
            Result = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can find both the failing step and its cause.
            Throw New Exception("J070114更 " & ex.Message, ex)
        Finally
            ' Runs whether the loop finished or threw, releasing the reader once its rows are no
            ' longer needed.
            If ObjectDataReader IsNot Nothing Then
                ObjectDataReader.Dispose()
            End If
        End Try

        ' Because every failure is rethrown, this line is reached only with Result set to True.
        Return Result

    End Function


End Class
