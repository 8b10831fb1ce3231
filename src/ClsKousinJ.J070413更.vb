' Recalculates and stores derived amounts for each JISY08K7 row with KBN '7413' in the year
' FiscalYear and prefecture PrefectureNumber, picking insurers either by InsurerNumber or by the
' SEL flag in 保険者マスタ according to gikbn1. For each selected row it reads the stored inputs and
' pulls further figures from JISY08KF742 and a base rate from 基礎率 through Refer2. It then derives
' differences, group subtotals, grand totals and a ratio in memory and writes them back with one
' UPDATE keyed on PKSEQ. Later values are built from earlier ones, so the order is fixed: block
' differences first, then group subtotals, then grand totals and the ratio. The reader is disposed
' on every exit, and any failure is rethrown with the method name in front of the message.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once all selected rows have been processed, including when none match. It never
    ''' returns False, because every failure leaves through the rethrow in the Catch, so callers
    ''' must handle exceptions rather than test the result. gikbn1 is spliced into the SQL as a
    ''' literal number: 0 selects the single insurer InsurerNumber, 1 selects insurers flagged SEL =
    ''' 1, and any other value matches no rows.
    ''' </summary>
    Public Function J070413更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can reach it; it stays Nothing if
        ' ExecuteSql2 throws.
        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing
        ' Set to True only after the loop ends; since the Catch always rethrows, this initial
        ' False is never returned.
        Dim rtn As Boolean = False

        '基礎率
        Dim KisoRitu As Decimal

        'SQL文の作成
        Dim mySql As String
        ' Each column gets a tb1_ alias, and the reader lookups below must use those alias names
        ' rather than the bare column names.
        mySql = "select "
        mySql = mySql & " tb1.PKSEQ as tb1_PKSEQ"
        mySql = mySql & ",tb1.NENDO as tb1_NENDO"
        mySql = mySql & ",tb1.TUKI as tb1_TUKI"
        mySql = mySql & ",tb1.TCD as tb1_TCD"
        mySql = mySql & ",tb1.HCD as tb1_HCD"
        mySql = mySql & ",tb1.DIV as tb1_DIV"
        mySql = mySql & ",tb1.KBN as tb1_KBN"
        mySql = mySql & ",tb1.CHKKEY as tb1_CHKKEY"
        mySql = mySql & ",tb1.J0001 as tb1_J0001"
        mySql = mySql & ",tb1.J0011 as tb1_J0011"
        mySql = mySql & ",tb1.J0012 as tb1_J0012"
        mySql = mySql & ",tb1.J0013 as tb1_J0013"
        mySql = mySql & ",tb1.J0015 as tb1_J0015"
        mySql = mySql & ",tb1.J0016 as tb1_J0016"
        mySql = mySql & ",tb1.J0017 as tb1_J0017"
        mySql = mySql & ",tb1.J0018 as tb1_J0018"
        mySql = mySql & ",tb1.J0019 as tb1_J0019"
        mySql = mySql & ",tb1.J0021 as tb1_J0021"
        mySql = mySql & ",tb1.J0022 as tb1_J0022"
        mySql = mySql & ",tb1.J0023 as tb1_J0023"
        mySql = mySql & ",tb1.J0025 as tb1_J0025"
        mySql = mySql & ",tb1.J0026 as tb1_J0026"
        mySql = mySql & ",tb1.J0027 as tb1_J0027"
        mySql = mySql & ",tb1.J0028 as tb1_J0028"
        mySql = mySql & ",tb1.J0029 as tb1_J0029"
        mySql = mySql & ",tb1.J0031 as tb1_J0031"
        mySql = mySql & ",tb1.J0032 as tb1_J0032"
        mySql = mySql & ",tb1.J0033 as tb1_J0033"
        mySql = mySql & ",tb1.J0035 as tb1_J0035"
        mySql = mySql & ",tb1.J0036 as tb1_J0036"
        mySql = mySql & ",tb1.J0037 as tb1_J0037"
        mySql = mySql & ",tb1.J0038 as tb1_J0038"
        mySql = mySql & ",tb1.J0039 as tb1_J0039"
        mySql = mySql & ",tb1.J0041 as tb1_J0041"
        mySql = mySql & ",tb1.J0042 as tb1_J0042"
        mySql = mySql & ",tb1.J0043 as tb1_J0043"
        mySql = mySql & ",tb1.J0045 as tb1_J0045"
        mySql = mySql & ",tb1.J0046 as tb1_J0046"
        mySql = mySql & ",tb1.J0047 as tb1_J0047"
        mySql = mySql & ",tb1.J0048 as tb1_J0048"
        mySql = mySql & ",tb1.J0049 as tb1_J0049"
        mySql = mySql & ",tb1.J0051 as tb1_J0051"
        mySql = mySql & ",tb1.J0052 as tb1_J0052"
        mySql = mySql & ",tb1.J0053 as tb1_J0053"
        mySql = mySql & ",tb1.J0055 as tb1_J0055"
        mySql = mySql & ",tb1.J0056 as tb1_J0056"
        mySql = mySql & ",tb1.J0057 as tb1_J0057"
        mySql = mySql & ",tb1.J0058 as tb1_J0058"
        mySql = mySql & ",tb1.J0059 as tb1_J0059"
        mySql = mySql & ",tb1.J0061 as tb1_J0061"
        mySql = mySql & ",tb1.J0062 as tb1_J0062"
        mySql = mySql & ",tb1.J0063 as tb1_J0063"
        mySql = mySql & ",tb1.J0071 as tb1_J0071"
        mySql = mySql & ",tb1.J0072 as tb1_J0072"
        mySql = mySql & ",tb1.J0073 as tb1_J0073"
        mySql = mySql & ",tb1.J0075 as tb1_J0075"
        mySql = mySql & ",tb1.J0076 as tb1_J0076"
        mySql = mySql & ",tb1.J0078 as tb1_J0078"
        mySql = mySql & ",tb1.J0079 as tb1_J0079"
        mySql = mySql & ",tb1.J0081 as tb1_J0081"
        mySql = mySql & ",tb1.J0082 as tb1_J0082"
        mySql = mySql & ",tb1.J0083 as tb1_J0083"
        mySql = mySql & ",tb1.J0085 as tb1_J0085"
        mySql = mySql & ",tb1.J0086 as tb1_J0086"
        mySql = mySql & ",tb1.J0088 as tb1_J0088"
        mySql = mySql & ",tb1.J0089 as tb1_J0089"
        mySql = mySql & ",tb1.J0091 as tb1_J0091"
        mySql = mySql & ",tb1.J0092 as tb1_J0092"
        mySql = mySql & ",tb1.J0093 as tb1_J0093"
        mySql = mySql & ",tb1.J0095 as tb1_J0095"
        mySql = mySql & ",tb1.J0096 as tb1_J0096"
        mySql = mySql & ",tb1.J0098 as tb1_J0098"
        mySql = mySql & ",tb1.J0099 as tb1_J0099"
        mySql = mySql & ",tb1.J0101 as tb1_J0101"
        mySql = mySql & ",tb1.J0102 as tb1_J0102"
        mySql = mySql & ",tb1.J0103 as tb1_J0103"
        mySql = mySql & ",tb1.J0105 as tb1_J0105"
        mySql = mySql & ",tb1.J0106 as tb1_J0106"
        mySql = mySql & ",tb1.J0108 as tb1_J0108"
        mySql = mySql & ",tb1.J0109 as tb1_J0109"
        mySql = mySql & ",tb1.J0111 as tb1_J0111"
        mySql = mySql & ",tb1.J0112 as tb1_J0112"
        mySql = mySql & ",tb1.J0113 as tb1_J0113"
        mySql = mySql & ",tb1.J0115 as tb1_J0115"
        mySql = mySql & ",tb1.J0116 as tb1_J0116"
        mySql = mySql & ",tb1.J0118 as tb1_J0118"
        mySql = mySql & ",tb1.J0119 as tb1_J0119"
        mySql = mySql & ",tb1.J0121 as tb1_J0121"
        mySql = mySql & ",tb1.J0122 as tb1_J0122"
        mySql = mySql & ",tb1.J0123 as tb1_J0123"
        mySql = mySql & ",tb1.J0131 as tb1_J0131"
        mySql = mySql & ",tb1.J0132 as tb1_J0132"
        mySql = mySql & ",tb1.J0133 as tb1_J0133"
        mySql = mySql & ",tb1.J0135 as tb1_J0135"
        mySql = mySql & ",tb1.J0136 as tb1_J0136"
        mySql = mySql & ",tb1.J0137 as tb1_J0137"
        mySql = mySql & ",tb1.J0138 as tb1_J0138"
        mySql = mySql & ",tb1.J0139 as tb1_J0139"
        mySql = mySql & ",tb1.J0141 as tb1_J0141"
        mySql = mySql & ",tb1.J0142 as tb1_J0142"
        mySql = mySql & ",tb1.J0143 as tb1_J0143"
        mySql = mySql & ",tb1.J0145 as tb1_J0145"
        mySql = mySql & ",tb1.J0146 as tb1_J0146"
        mySql = mySql & ",tb1.J0147 as tb1_J0147"
        mySql = mySql & ",tb1.J0148 as tb1_J0148"
        mySql = mySql & ",tb1.J0149 as tb1_J0149"
        mySql = mySql & ",tb1.J0151 as tb1_J0151"
        mySql = mySql & ",tb1.J0152 as tb1_J0152"
        mySql = mySql & ",tb1.J0161 as tb1_J0161"
        mySql = mySql & ",tb1.J0162 as tb1_J0162"
        mySql = mySql & ",tb1.J0163 as tb1_J0163"
        mySql = mySql & ",tb1.J0165 as tb1_J0165"
        mySql = mySql & ",tb1.J0166 as tb1_J0166"
        mySql = mySql & ",tb1.J0167 as tb1_J0167"
        mySql = mySql & ",tb1.J0168 as tb1_J0168"
        mySql = mySql & ",tb1.J0169 as tb1_J0169"
        mySql = mySql & ",tb1.J0171 as tb1_J0171"
        mySql = mySql & ",tb1.J0172 as tb1_J0172"
        mySql = mySql & ",tb1.J0173 as tb1_J0173"
        mySql = mySql & ",tb1.J0175 as tb1_J0175"
        mySql = mySql & ",tb1.J0176 as tb1_J0176"
        mySql = mySql & ",tb1.J0177 as tb1_J0177"
        mySql = mySql & ",tb1.J0178 as tb1_J0178"
        mySql = mySql & ",tb1.J0179 as tb1_J0179"
        mySql = mySql & ",tb1.J0181 as tb1_J0181"
        mySql = mySql & ",tb1.J0182 as tb1_J0182"
        mySql = mySql & ",tb1.J0191 as tb1_J0191"
        mySql = mySql & ",tb1.J0192 as tb1_J0192"
        mySql = mySql & ",tb1.J0193 as tb1_J0193"
        mySql = mySql & " from JISY08K7 as tb1"
        ' The insurer filter ORs two branches, each guarded by gikbn1 compared with 0 or 1 inside
        ' SQL. With gikbn1 = 0 only HCD = InsurerNumber passes; with gikbn1 = 1 a row passes when
        ' the 保険者マスタ entry with the same TCD and HCD has SEL = 1. In both cases HCD must lie
        ' between 300 and 887 inclusive and KBN must equal '7413'.
        mySql = mySql & "  where tb1.NENDO =  '" & FiscalYear & "'" & " " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  " & "((" & "tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0" & ")" _
            & " or (" _
            & " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" _
            & "  and   " _
            & gikbn1.ToString & "= 1" _
            & ")" _
            & ") " _
            & " and  tb1.HCD between 300 and 887 " _
            & " and  tb1.KBN = '7413' "
        Try
            'OdbcDataReaderを取得
            myReader = _database.ExecuteSql2(mySql)
            ' With no matching rows the loop is skipped and the method still returns True.
            If myReader.HasRows = True Then

                ' Rows are handled independently; nothing computed for one row feeds another, and
                ' KisoRitu is reassigned for each row.
                While myReader.Read()

                    ' Column values are converted implicitly to Date and Decimal, so a NULL in any
                    ' column read here fails the conversion and ends the run through the Catch.
                    Dim tb1_NENDO As Date = myReader.Item("tb1_NENDO")
                    Dim tb1_KBN As String = myReader.Item("tb1_KBN")
                    Dim tb1_J0011 As Decimal = myReader.Item("tb1_J0011")
                    Dim tb1_J0012 As Decimal = myReader.Item("tb1_J0012")
                    Dim tb1_J0015 As Decimal = myReader.Item("tb1_J0015")
                    Dim tb1_J0016 As Decimal = myReader.Item("tb1_J0016")
                    Dim tb1_J0017 As Decimal = myReader.Item("tb1_J0017")
                    ' This lookup and the seven like it read the JISY08KF742 row with the same
                    ' NENDO, TCD, HCD and KBN as the current row, using the raw reader values in
                    ' the condition. The source columns are J1508/J1509 (and J2508/J2509,
                    ' J3508/J3509, J4508/J4509), not J?501/J?502. These values are written to
                    ' J0028/J0029, J0048/J0049, J0088/J0089 and J0108/J0109 and are added into the
                    ' subtotals.
                    Dim hw_J1501 As Decimal = Refer2("JISY08KF742", "J1508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim hw_J1502 As Decimal = Refer2("JISY08KF742", "J1509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0031 As Decimal = myReader.Item("tb1_J0031")
                    Dim tb1_J0032 As Decimal = myReader.Item("tb1_J0032")
                    Dim tb1_J0035 As Decimal = myReader.Item("tb1_J0035")
                    Dim tb1_J0036 As Decimal = myReader.Item("tb1_J0036")
                    Dim tb1_J0037 As Decimal = myReader.Item("tb1_J0037")
                    Dim hw_J2501 As Decimal = Refer2("JISY08KF742", "J2508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim hw_J2502 As Decimal = Refer2("JISY08KF742", "J2509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0051 As Decimal = myReader.Item("tb1_J0051")
                    Dim tb1_J0052 As Decimal = myReader.Item("tb1_J0052")
                    Dim tb1_J0055 As Decimal = myReader.Item("tb1_J0055")
                    Dim tb1_J0056 As Decimal = myReader.Item("tb1_J0056")
                    Dim tb1_J0057 As Decimal = myReader.Item("tb1_J0057")
                    Dim tb1_J0071 As Decimal = myReader.Item("tb1_J0071")
                    Dim tb1_J0072 As Decimal = myReader.Item("tb1_J0072")
                    Dim tb1_J0075 As Decimal = myReader.Item("tb1_J0075")
                    Dim tb1_J0076 As Decimal = myReader.Item("tb1_J0076")
                    ' The third and fourth lookup pairs feed J0121/J0122, while the first two feed
                    ' J0061/J0062.
                    Dim hw_J3501 As Decimal = Refer2("JISY08KF742", "J3508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim hw_J3502 As Decimal = Refer2("JISY08KF742", "J3509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0091 As Decimal = myReader.Item("tb1_J0091")
                    Dim tb1_J0092 As Decimal = myReader.Item("tb1_J0092")
                    Dim tb1_J0095 As Decimal = myReader.Item("tb1_J0095")
                    Dim tb1_J0096 As Decimal = myReader.Item("tb1_J0096")
                    Dim hw_J4501 As Decimal = Refer2("JISY08KF742", "J4508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim hw_J4502 As Decimal = Refer2("JISY08KF742", "J4509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0111 As Decimal = myReader.Item("tb1_J0111")
                    Dim tb1_J0112 As Decimal = myReader.Item("tb1_J0112")
                    Dim tb1_J0115 As Decimal = myReader.Item("tb1_J0115")
                    Dim tb1_J0116 As Decimal = myReader.Item("tb1_J0116")
                    Dim tb1_J0131 As Decimal = myReader.Item("tb1_J0131")
                    Dim tb1_J0132 As Decimal = myReader.Item("tb1_J0132")
                    Dim tb1_J0135 As Decimal = myReader.Item("tb1_J0135")
                    Dim tb1_J0136 As Decimal = myReader.Item("tb1_J0136")
                    Dim tb1_J0141 As Decimal = myReader.Item("tb1_J0141")
                    Dim tb1_J0142 As Decimal = myReader.Item("tb1_J0142")
                    Dim tb1_J0145 As Decimal = myReader.Item("tb1_J0145")
                    Dim tb1_J0146 As Decimal = myReader.Item("tb1_J0146")
                    Dim tb1_J0147 As Decimal = myReader.Item("tb1_J0147")
                    Dim tb1_J0161 As Decimal = myReader.Item("tb1_J0161")
                    Dim tb1_J0162 As Decimal = myReader.Item("tb1_J0162")
                    Dim tb1_J0165 As Decimal = myReader.Item("tb1_J0165")
                    Dim tb1_J0166 As Decimal = myReader.Item("tb1_J0166")
                    Dim tb1_J0171 As Decimal = myReader.Item("tb1_J0171")
                    Dim tb1_J0172 As Decimal = myReader.Item("tb1_J0172")
                    Dim tb1_J0175 As Decimal = myReader.Item("tb1_J0175")
                    Dim tb1_J0176 As Decimal = myReader.Item("tb1_J0176")
                    Dim tb1_J0177 As Decimal = myReader.Item("tb1_J0177")

                    ' The base rate for this row's year with 区分コード 13 is rounded to 8 decimal
                    ' places. It is fetched again for every row, and its condition uses the string
                    ' form of the Date-converted NENDO, not the raw column value used by the
                    ' JISY08KF742 lookups. It is stored in J0001 and scales J0139 and J0169.
                    KisoRitu = _common.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    'J0001 計上額(率)     ＝ 基礎率(13)
                    'J0021 確定点数　　　 ＝ HW_J1501
                    'J0022 確定点数(月)   ＝ HW_J1502
                    'J0025 診療実日数(年)＝ HW_J1504
                    'J0026 診療実日数(月)＝ HW_J1505
                    'J0027 レセプト件数　＝ HW_J1506

                    'J0041 確定点数　　　 ＝ HW_J2501
                    'J0042 確定点数(月)   ＝ HW_J2502
                    'J0045 診療実日数(年)＝ HW_J2504
                    'J0046 診療実日数(月)＝ HW_J2505
                    'J0047 レセプト件数　＝ HW_J2506

                    'J0063 保険料相当点数 ＝ 0

                    'J0073 前月累計額     ＝ J0071 - J0072 - J0075 - J0076 + 0
                    'J0081 確定点数　　　 ＝ HW_J3501
                    'J0082 確定点数(月)   ＝ HW_J3502
                    'J0085 診療実日数(年)＝ HW_J3504
                    'J0086 診療実日数(月)＝ HW_J3505

                    'J0093 前月累計額     ＝ J0091 - J0092 - J0095 - J0096 + 0
                    'J0101 確定点数　　　 ＝ HW_J4501
                    'J0102 確定点数(月)   ＝ HW_J4502
                    'J0105 診療実日数(年)＝ HW_J4504
                    'J0106 診療実日数(月)＝ HW_J4505

                    'J0113 前月累計額     ＝ J0111 - J0112 - J0115 - J0116 + 0
                    'J0123 保険料相当点数 ＝ 0

                    'J0133 前月累計額     ＝ J0131 - J0132 - J0135 - J0136 + 0
                    'J0143 前月累計額     ＝ J0141 - J0142 - J0145 - J0146 + 0

                    'J0151 前月累計額     ＝ J0138 + J0148 + 0
                    'J0152 当月発生額     ＝ J0139 + J0149 + 0

                    'J0181 累計額　　　　 ＝ J0168 + J0178
                    'J0182 当月発生額     ＝ J0169 + J0179
                    Dim hw_J0018 As Decimal = tb1_J0011 - tb1_J0015
                    ' Each block has the same shape: the ?8 field is the first input minus the
                    ' fifth, and the ?9 field derives the monthly figure. Here J0011 = 1000, J0015
                    ' = 100, J0012 = 50 and J0017 = 20 give J0018 = 900 and J0019 = 70.
                    Dim hw_J0019 As Decimal = tb1_J0012 + tb1_J0017

                    Dim hw_J0038 As Decimal = tb1_J0031 - tb1_J0035
                    ' J0039 is eight tenths of J0038, rounded to a whole number with ROUND_DOWN,
                    ' plus J0037. With J0031 = 1000 and J0035 = 15, J0038 = 985 and J0039 = 788 +
                    ' J0037.
                    Dim hw_J0039 As Decimal = _common.Round((hw_J0038 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037

                    Dim hw_J0058 As Decimal = tb1_J0051 - tb1_J0055
                    ' The same eight-tenths rule as J0039, applied to the J0051/J0055 block.
                    Dim hw_J0059 As Decimal = _common.Round((hw_J0058 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057
                    ' The first group subtotal adds the three in-table blocks and the two
                    ' JISY08KF742 figures. It needs hw_J0018 through hw_J0059 to be computed
                    ' already and feeds the grand totals J0191/J0192.
                    Dim hw_J0061 As Decimal = (hw_J0018 + hw_J1501 + hw_J0038 + hw_J2501 + hw_J0058)
                    Dim hw_J0062 As Decimal = (hw_J0019 + hw_J1502 + hw_J0039 + hw_J2502 + hw_J0059)

                    ' In the J0071, J0091 and J0111 blocks the ?9 field is just the stored ?2
                    ' value, with no rounding and no added term.
                    Dim hw_J0078 As Decimal = tb1_J0071 - tb1_J0075
                    Dim hw_J0079 As Decimal = tb1_J0072

                    Dim hw_J0098 As Decimal = tb1_J0091 - tb1_J0095
                    Dim hw_J0099 As Decimal = tb1_J0092

                    Dim hw_J0118 As Decimal = tb1_J0111 - tb1_J0115
                    Dim hw_J0119 As Decimal = tb1_J0112
                    ' J0121/J0122 mirror J0061/J0062 for the second group, combining these three
                    ' blocks with the third and fourth JISY08KF742 pairs.
                    Dim hw_J0121 As Decimal = hw_J0078 + hw_J3501 + hw_J0098 + hw_J4501 + hw_J0118
                    Dim hw_J0122 As Decimal = hw_J0079 + hw_J3502 + hw_J0099 + hw_J4502 + hw_J0119

                    Dim hw_J0138 As Decimal = tb1_J0131 - tb1_J0135
                    ' J0139 rounds two parts separately and adds them: eight tenths of J0138 and
                    ' J0138 times the base rate, each rounded to a whole number with ROUND_DOWN.
                    ' With J0138 = 1000 and a rate of 0.05, that gives 800 + 50 = 850.
                    Dim hw_J0139 As Decimal = _common.Round((hw_J0138 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(hw_J0138 * KisoRitu, 0, enmRoundType.ROUND_DOWN)

                    Dim hw_J0148 As Decimal = tb1_J0141 - tb1_J0145
                    ' Same shape as J0019: the stored ?2 value plus the ?7 value.
                    Dim hw_J0149 As Decimal = tb1_J0142 + tb1_J0147

                    ' J0151/J0152 combine the J0131 and J0141 blocks into the third group
                    ' subtotal.
                    Dim hw_J0151 As Decimal = hw_J0138 + hw_J0148
                    Dim hw_J0152 As Decimal = hw_J0139 + hw_J0149

                    Dim hw_J0168 As Decimal = tb1_J0161 - tb1_J0165
                    ' Unlike J0139, J0169 rounds once after multiplying by the combined factor.
                    ' Because 8 / 10 is a Double in Visual Basic, the product is computed as
                    ' Double before Round. The two forms can differ: for 13 at rate 0.05, separate
                    ' rounding gives 10 + 0 = 10, while 13 × 0.85 = 11.05 gives 11, assuming
                    ' ROUND_DOWN drops the fraction.
                    Dim hw_J0169 As Decimal = _common.Round(hw_J0168 * (8 / 10 + KisoRitu), 0, enmRoundType.ROUND_DOWN)

                    Dim hw_J0178 As Decimal = tb1_J0171 - tb1_J0175
                    Dim hw_J0179 As Decimal = tb1_J0172 + tb1_J0177
                    ' J0181/J0182 combine the J0161 and J0171 blocks into the fourth group
                    ' subtotal.
                    Dim hw_J0181 As Decimal = hw_J0168 + hw_J0178
                    Dim hw_J0182 As Decimal = hw_J0169 + hw_J0179

                    ' The grand totals add the four group subtotals, so every subtotal above must
                    ' be computed first.
                    Dim hw_J0191 As Decimal = hw_J0061 + hw_J0121 + hw_J0151 + hw_J0181
                    Dim hw_J0192 As Decimal = hw_J0062 + hw_J0122 + hw_J0152 + hw_J0182

                    ' mySql is rebuilt for each row; the select text is no longer needed because
                    ' the open reader already holds its results.
                    mySql = "UPDATE JISY08K7 SET "

                    ' The rate written here already carries its 8-place rounding, so the stored
                    ' J0001 matches the factor used in J0139 and J0169.
                    mySql = mySql & " J0001 =  " & KisoRitu
                    ' Arithmetic binds tighter than & in Visual Basic, so the difference is
                    ' computed before it is appended. For example, J0011 = 5000, J0012 = 300,
                    ' J0015 = 200 and J0016 = 100 write J0013 = 4400. The ?3 fields of the other
                    ' blocks use the same four-term formula.
                    mySql = mySql & "," & "J0013" & " =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    mySql = mySql & "," & "J0018" & " =  " & hw_J0018
                    mySql = mySql & "," & "J0019" & " =  " & hw_J0019
                    ' J0021 to J0027 (there is no J0024) copy J1501 to J1506 from the matching
                    ' JISY08KF742 row, one Refer2 call each, and each result is appended in its
                    ' string form. Counting these 22 lookups, the 8 earlier ones and the base
                    ' rate, each row makes 31 Refer2 calls.
                    mySql = mySql & "," & "J0021" & " =  " & Refer2("JISY08KF742", "J1501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0022" & " =  " & Refer2("JISY08KF742", "J1502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0023" & " =  " & Refer2("JISY08KF742", "J1503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0025" & " =  " & Refer2("JISY08KF742", "J1504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0026" & " =  " & Refer2("JISY08KF742", "J1505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0027" & " =  " & Refer2("JISY08KF742", "J1506", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    ' J0028/J0029 receive the J1508/J1509 values held in hw_J1501/hw_J1502, the
                    ' same values added into J0061/J0062.
                    mySql = mySql & "," & "J0028" & " =  " & hw_J1501
                    mySql = mySql & "," & "J0029" & " =  " & hw_J1502
                    mySql = mySql & "," & "J0033" & " =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    mySql = mySql & "," & "J0038" & " =  " & hw_J0038
                    mySql = mySql & "," & "J0039" & " =  " & hw_J0039
                    mySql = mySql & "," & "J0041" & " =  " & Refer2("JISY08KF742", "J2501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0042" & " =  " & Refer2("JISY08KF742", "J2502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0043" & " =  " & Refer2("JISY08KF742", "J2503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0045" & " =  " & Refer2("JISY08KF742", "J2504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0046" & " =  " & Refer2("JISY08KF742", "J2505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0047" & " =  " & Refer2("JISY08KF742", "J2506", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0048" & " =  " & hw_J2501
                    mySql = mySql & "," & "J0049" & " =  " & hw_J2502
                    mySql = mySql & "," & "J0053" & " =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    mySql = mySql & "," & "J0058" & " =  " & hw_J0058
                    mySql = mySql & "," & "J0059" & " =  " & hw_J0059
                    mySql = mySql & "," & "J0061" & " =  " & hw_J0061
                    mySql = mySql & "," & "J0062" & " =  " & hw_J0062
                    ' J0063 is written as a literal 0 regardless of the row's data.
                    mySql = mySql & "," & "J0063" & " =  " & 0
                    mySql = mySql & "," & "J0073" & " =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    mySql = mySql & "," & "J0078" & " =  " & hw_J0078
                    mySql = mySql & "," & "J0079" & " =  " & hw_J0079
                    ' This block copies five columns, J3501 to J3505, against six in the J0021 and
                    ' J0041 blocks.
                    mySql = mySql & "," & "J0081" & " =  " & Refer2("JISY08KF742", "J3501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0082" & " =  " & Refer2("JISY08KF742", "J3502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0083" & " =  " & Refer2("JISY08KF742", "J3503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0085" & " =  " & Refer2("JISY08KF742", "J3504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0086" & " =  " & Refer2("JISY08KF742", "J3505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0088" & " =  " & hw_J3501
                    mySql = mySql & "," & "J0089" & " =  " & hw_J3502
                    mySql = mySql & "," & "J0093" & " =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    mySql = mySql & "," & "J0098" & " =  " & hw_J0098
                    mySql = mySql & "," & "J0099" & " =  " & hw_J0099
                    mySql = mySql & "," & "J0101" & " =  " & Refer2("JISY08KF742", "J4501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0102" & " =  " & Refer2("JISY08KF742", "J4502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0103" & " =  " & Refer2("JISY08KF742", "J4503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0105" & " =  " & Refer2("JISY08KF742", "J4504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0106" & " =  " & Refer2("JISY08KF742", "J4505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    mySql = mySql & "," & "J0108" & " =  " & hw_J4501
                    mySql = mySql & "," & "J0109" & " =  " & hw_J4502
                    mySql = mySql & "," & "J0113" & " =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    mySql = mySql & "," & "J0118" & " =  " & hw_J0118
                    mySql = mySql & "," & "J0119" & " =  " & hw_J0119
                    mySql = mySql & "," & "J0121" & " =  " & hw_J0121
                    mySql = mySql & "," & "J0122" & " =  " & hw_J0122
                    ' Like J0063, J0123 is always written as 0.
                    mySql = mySql & "," & "J0123" & " =  " & 0
                    mySql = mySql & "," & "J0133" & " =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    mySql = mySql & "," & "J0138" & " =  " & hw_J0138
                    mySql = mySql & "," & "J0139" & " =  " & hw_J0139
                    mySql = mySql & "," & "J0143" & " =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    mySql = mySql & "," & "J0148" & " =  " & hw_J0148
                    mySql = mySql & "," & "J0149" & " =  " & hw_J0149
                    mySql = mySql & "," & "J0151" & " =  " & hw_J0151
                    mySql = mySql & "," & "J0152" & " =  " & hw_J0152
                    mySql = mySql & "," & "J0163" & " =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    mySql = mySql & "," & "J0168" & " =  " & hw_J0168
                    mySql = mySql & "," & "J0169" & " =  " & hw_J0169
                    mySql = mySql & "," & "J0173" & " =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    mySql = mySql & "," & "J0178" & " =  " & hw_J0178
                    mySql = mySql & "," & "J0179" & " =  " & hw_J0179
                    mySql = mySql & "," & "J0181" & " =  " & hw_J0181
                    mySql = mySql & "," & "J0182" & " =  " & hw_J0182
                    ' The grand totals are written from the in-memory values, not read back from
                    ' the columns updated above.
                    mySql = mySql & "," & "J0191" & " =  " & hw_J0191
                    mySql = mySql & "," & "J0192" & " =  " & hw_J0192
                    ' J0193 is J0192 divided by J0191, rounded to 8 places. The zero test avoids a
                    ' Decimal division by zero, which would throw, and Visual Basic's If operator
                    ' evaluates only the chosen branch. For example, J0191 = 2000 and J0192 = 1700
                    ' write 0.85.
                    mySql = mySql & "," & "J0193" & " =  " & If(hw_J0191 = 0, 0, _common.Round(hw_J0192 / hw_J0191, 8, enmRoundType.ROUND_OFF))
                    ' The WHERE clause targets the row being read through its PKSEQ, taken from
                    ' the reader.
                    mySql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' One UPDATE is sent per row while the reader is still positioned on that row.
                    _database.ExecuteSql(mySql)

                End While

            End If
            ' Reached only when the select and every per-row UPDATE completed without an
            ' exception.
            rtn = True
        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the original exception as
            ' InnerException, so callers can see which recalculation failed.
            Throw New Exception("J070413更 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure; the Nothing test covers the case where ExecuteSql2
            ' threw before a reader was assigned.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return rtn

    End Function

End Class
