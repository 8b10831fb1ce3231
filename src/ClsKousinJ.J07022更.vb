' Recalculates the derived columns of JISY0812A for the rows of one NENDO and TCD, and writes them
' back one row at a time. J07022更 selects the matching rows with their J columns. For each row it
' reads some inputs straight from the row and fetches others from JISY08F22C through Refer2, keyed
' on that row's NENDO, TCD and HCD. It takes a rate from 基礎率 chosen by HCD range, then builds
' differences, 9/10 shares, rate shares, group sums and a final ratio. Each row gets one UPDATE
' keyed by PKSEQ. None of the columns read from the row are among those written, so the same
' stored inputs give the same results on a rerun. FiscalYear, PrefectureNumber and InsurerNumber
' must be set on the class before the call.
Option Strict Off
Imports System.Math
Imports System.Data.Odbc
Imports BRINOVAN.Cls07KijyunJ

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses which HCD rows are recalculated: 0 means only InsurerNumber's row, and 1
    ''' means every HCD whose 保険者マスタ SEL is 1. Returns True once every selected row has been
    ''' updated; on any failure it throws instead of returning False.
    ''' </summary>
    Public Function J07022更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever handed back a
        ' reader.
        Dim dr As OdbcDataReader = Nothing
        Dim flag As Boolean = False
        Dim sql_select As String = ""


        ' Each column is aliased with a tb1_ prefix, and the reads below use those aliases. A new
        ' input column needs both an alias here and a matching dr("tb1_...") read.
        sql_select = "select "
        sql_select &= " tb1.PKSEQ as tb1_PKSEQ"
        sql_select &= ",tb1.NENDO as tb1_NENDO"
        sql_select &= ",tb1.TUKI as tb1_TUKI"
        sql_select &= ",tb1.TCD as tb1_TCD"
        sql_select &= ",tb1.HCD as tb1_HCD"
        sql_select &= ",tb1.DIV as tb1_DIV"
        sql_select &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql_select &= ",tb1.J0001 as tb1_J0001"
        sql_select &= ",tb1.J0011 as tb1_J0011"
        sql_select &= ",tb1.J0012 as tb1_J0012"
        sql_select &= ",tb1.J0013 as tb1_J0013"
        sql_select &= ",tb1.J0015 as tb1_J0015"
        sql_select &= ",tb1.J0016 as tb1_J0016"
        sql_select &= ",tb1.J0017 as tb1_J0017"
        sql_select &= ",tb1.J0018 as tb1_J0018"
        sql_select &= ",tb1.J0019 as tb1_J0019"
        sql_select &= ",tb1.J0021 as tb1_J0021"
        sql_select &= ",tb1.J0022 as tb1_J0022"
        sql_select &= ",tb1.J0023 as tb1_J0023"
        sql_select &= ",tb1.J0025 as tb1_J0025"
        sql_select &= ",tb1.J0026 as tb1_J0026"
        sql_select &= ",tb1.J0027 as tb1_J0027"
        sql_select &= ",tb1.J0028 as tb1_J0028"
        sql_select &= ",tb1.J0029 as tb1_J0029"
        sql_select &= ",tb1.J0031 as tb1_J0031"
        sql_select &= ",tb1.J0032 as tb1_J0032"
        sql_select &= ",tb1.J0033 as tb1_J0033"
        sql_select &= ",tb1.J0035 as tb1_J0035"
        sql_select &= ",tb1.J0036 as tb1_J0036"
        sql_select &= ",tb1.J0037 as tb1_J0037"
        sql_select &= ",tb1.J0038 as tb1_J0038"
        sql_select &= ",tb1.J0039 as tb1_J0039"
        sql_select &= ",tb1.J0041 as tb1_J0041"
        sql_select &= ",tb1.J0042 as tb1_J0042"
        sql_select &= ",tb1.J0043 as tb1_J0043"
        sql_select &= ",tb1.J0045 as tb1_J0045"
        sql_select &= ",tb1.J0046 as tb1_J0046"
        sql_select &= ",tb1.J0047 as tb1_J0047"
        sql_select &= ",tb1.J0048 as tb1_J0048"
        sql_select &= ",tb1.J0049 as tb1_J0049"
        sql_select &= ",tb1.J0051 as tb1_J0051"
        sql_select &= ",tb1.J0052 as tb1_J0052"
        sql_select &= ",tb1.J0053 as tb1_J0053"
        sql_select &= ",tb1.J0055 as tb1_J0055"
        sql_select &= ",tb1.J0056 as tb1_J0056"
        sql_select &= ",tb1.J0057 as tb1_J0057"
        sql_select &= ",tb1.J0058 as tb1_J0058"
        sql_select &= ",tb1.J0059 as tb1_J0059"
        sql_select &= ",tb1.J0061 as tb1_J0061"
        sql_select &= ",tb1.J0062 as tb1_J0062"
        sql_select &= ",tb1.J0063 as tb1_J0063"
        sql_select &= ",tb1.J0071 as tb1_J0071"
        sql_select &= ",tb1.J0072 as tb1_J0072"
        sql_select &= ",tb1.J0073 as tb1_J0073"
        sql_select &= ",tb1.J0075 as tb1_J0075"
        sql_select &= ",tb1.J0076 as tb1_J0076"
        sql_select &= ",tb1.J0078 as tb1_J0078"
        sql_select &= ",tb1.J0079 as tb1_J0079"
        sql_select &= ",tb1.J0081 as tb1_J0081"
        sql_select &= ",tb1.J0082 as tb1_J0082"
        sql_select &= ",tb1.J0083 as tb1_J0083"
        sql_select &= ",tb1.J0085 as tb1_J0085"
        sql_select &= ",tb1.J0086 as tb1_J0086"
        sql_select &= ",tb1.J0088 as tb1_J0088"
        sql_select &= ",tb1.J0089 as tb1_J0089"
        sql_select &= ",tb1.J0091 as tb1_J0091"
        sql_select &= ",tb1.J0092 as tb1_J0092"
        sql_select &= ",tb1.J0093 as tb1_J0093"
        sql_select &= ",tb1.J0095 as tb1_J0095"
        sql_select &= ",tb1.J0096 as tb1_J0096"
        sql_select &= ",tb1.J0098 as tb1_J0098"
        sql_select &= ",tb1.J0099 as tb1_J0099"
        sql_select &= ",tb1.J0101 as tb1_J0101"
        sql_select &= ",tb1.J0102 as tb1_J0102"
        sql_select &= ",tb1.J0103 as tb1_J0103"
        sql_select &= ",tb1.J0105 as tb1_J0105"
        sql_select &= ",tb1.J0106 as tb1_J0106"
        sql_select &= ",tb1.J0108 as tb1_J0108"
        sql_select &= ",tb1.J0109 as tb1_J0109"
        sql_select &= ",tb1.J0111 as tb1_J0111"
        sql_select &= ",tb1.J0112 as tb1_J0112"
        sql_select &= ",tb1.J0113 as tb1_J0113"
        sql_select &= ",tb1.J0115 as tb1_J0115"
        sql_select &= ",tb1.J0116 as tb1_J0116"
        sql_select &= ",tb1.J0118 as tb1_J0118"
        sql_select &= ",tb1.J0119 as tb1_J0119"
        sql_select &= ",tb1.J0121 as tb1_J0121"
        sql_select &= ",tb1.J0122 as tb1_J0122"
        sql_select &= ",tb1.J0123 as tb1_J0123"
        sql_select &= ",tb1.J0131 as tb1_J0131"
        sql_select &= ",tb1.J0132 as tb1_J0132"
        sql_select &= ",tb1.J0133 as tb1_J0133"
        sql_select &= ",tb1.J0135 as tb1_J0135"
        sql_select &= ",tb1.J0136 as tb1_J0136"
        sql_select &= ",tb1.J0137 as tb1_J0137"
        sql_select &= ",tb1.J0138 as tb1_J0138"
        sql_select &= ",tb1.J0139 as tb1_J0139"
        sql_select &= ",tb1.J0141 as tb1_J0141"
        sql_select &= ",tb1.J0142 as tb1_J0142"
        sql_select &= ",tb1.J0143 as tb1_J0143"
        sql_select &= ",tb1.J0145 as tb1_J0145"
        sql_select &= ",tb1.J0146 as tb1_J0146"
        sql_select &= ",tb1.J0147 as tb1_J0147"
        sql_select &= ",tb1.J0148 as tb1_J0148"
        sql_select &= ",tb1.J0149 as tb1_J0149"
        sql_select &= ",tb1.J0151 as tb1_J0151"
        sql_select &= ",tb1.J0152 as tb1_J0152"
        sql_select &= ",tb1.J0161 as tb1_J0161"
        sql_select &= ",tb1.J0162 as tb1_J0162"
        sql_select &= ",tb1.J0163 as tb1_J0163"
        sql_select &= ",tb1.J0165 as tb1_J0165"
        sql_select &= ",tb1.J0166 as tb1_J0166"
        sql_select &= ",tb1.J0167 as tb1_J0167"
        sql_select &= ",tb1.J0168 as tb1_J0168"
        sql_select &= ",tb1.J0169 as tb1_J0169"
        sql_select &= ",tb1.J0171 as tb1_J0171"
        sql_select &= ",tb1.J0172 as tb1_J0172"
        sql_select &= ",tb1.J0173 as tb1_J0173"
        sql_select &= ",tb1.J0175 as tb1_J0175"
        sql_select &= ",tb1.J0176 as tb1_J0176"
        sql_select &= ",tb1.J0177 as tb1_J0177"
        sql_select &= ",tb1.J0178 as tb1_J0178"
        sql_select &= ",tb1.J0179 as tb1_J0179"
        sql_select &= ",tb1.J0181 as tb1_J0181"
        sql_select &= ",tb1.J0182 as tb1_J0182"
        sql_select &= ",tb1.J0191 as tb1_J0191"
        sql_select &= ",tb1.J0192 as tb1_J0192"
        sql_select &= ",tb1.J0193 as tb1_J0193"
        sql_select &= " from JISY0812A as tb1"
        ' Only one of the two OR branches can match for a given gikbn1. With 0, HCD must equal
        ' InsurerNumber; with 1, the scalar subquery on 保険者マスタ must return SEL = 1. Any other
        ' gikbn1 value selects nothing. If 保険者マスタ has no row for the TCD/HCD, the subquery yields
        ' NULL and the row is excluded. HCD is also limited to 1..887, so the HCD-range tests
        ' below always see a value in that span.
        sql_select &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and  tb1.HCD between 001 and 887 "
        Try
            ' The reader stays open for the whole loop, because each row's UPDATE is built from
            ' values taken out of it.
            dr = _database.ExecuteSql2(sql_select)
            ' When no rows match, the loop is skipped and the method still returns True.
            If dr.HasRows Then
                While dr.Read

                    ' NENDO is read as a Date for the 基礎率 lookup. The JISY08F22C lookups
                    ' concatenate the raw column value instead.
                    Dim w_NENDO As Date = dr("tb1_NENDO")                   'NENDO
                    ' HCD decides which 基礎率 区分コード applies and whether J0063 and J0123 get a value
                    ' or 0.
                    Dim w_HCD As Decimal = dr("tb1_HCD")                    'HCD
                    ' These reads convert the column to Decimal implicitly. A NULL column cannot
                    ' convert, so it throws and the exception is reported through the Catch below.
                    Dim w_J0011 As Decimal = dr("tb1_J0011")                'J0011
                    Dim w_J0012 As Decimal = dr("tb1_J0012")                'J0012
                    Dim w_J0015 As Decimal = dr("tb1_J0015")                'J0015
                    Dim w_J0016 As Decimal = dr("tb1_J0016")                'J0016
                    Dim w_J0017 As Decimal = dr("tb1_J0017")                'J0017
                    ' Despite the name, this holds JISY08F22C.J1502. It is written to J0022 and
                    ' used in J0063, while J0021 itself gets J1501 in the UPDATE.
                    Dim w_J0021 As Decimal = Refer2("JISY08F22C", "J1502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J1502
                    ' Holds J1506. It is written to J0027 and used in J0063; J0025 itself gets
                    ' J1504.
                    Dim w_J0025 As Decimal = Refer2("JISY08F22C", "J1506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J1506
                    ' Holds J1508. It is written unchanged to J0028 and is one of the five addends
                    ' of J0061.
                    Dim w_J0028 As Decimal = Refer2("JISY08F22C", "J1508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J1508
                    ' Holds J1509. It is written to J0029, added into J0062, and subtracted in
                    ' J0063.
                    Dim w_J0029 As Decimal = Refer2("JISY08F22C", "J1509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J1509
                    Dim w_J0031 As Decimal = dr("tb1_J0031")                'J0031
                    Dim w_J0032 As Decimal = dr("tb1_J0032")                'J0032
                    Dim w_J0035 As Decimal = dr("tb1_J0035")                'J0035
                    Dim w_J0036 As Decimal = dr("tb1_J0036")                'J0036
                    Dim w_J0037 As Decimal = dr("tb1_J0037")                'J0037
                    ' Holds J2502. It is written to J0042 and added in J0063; J0041 gets J2501
                    ' separately.
                    Dim w_J0042 As Decimal = Refer2("JISY08F22C", "J2502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J2502
                    ' Holds J2506. It is written to J0047 and added in J0063; J0045 and J0046 get
                    ' J2504 and J2505.
                    Dim w_J0047 As Decimal = Refer2("JISY08F22C", "J2506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J2506
                    ' J2508 and J2509 feed J0048/J0049 and the J0061/J0062 sums the same way
                    ' J1508/J1509 do.
                    Dim w_J0048 As Decimal = Refer2("JISY08F22C", "J2508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J2508
                    Dim w_J0049 As Decimal = Refer2("JISY08F22C", "J2509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J2509
                    Dim w_J0051 As Decimal = dr("tb1_J0051")                'J0051
                    Dim w_J0052 As Decimal = dr("tb1_J0052")                'J0052
                    Dim w_J0055 As Decimal = dr("tb1_J0055")                'J0055
                    Dim w_J0056 As Decimal = dr("tb1_J0056")                'J0056
                    Dim w_J0057 As Decimal = dr("tb1_J0057")                'J0057
                    Dim w_J0071 As Decimal = dr("tb1_J0071")                'J0071
                    Dim w_J0072 As Decimal = dr("tb1_J0072")                'J0072
                    Dim w_J0075 As Decimal = dr("tb1_J0075")                'J0075
                    Dim w_J0076 As Decimal = dr("tb1_J0076")                'J0076
                    ' Holds J3502. It is written to J0082 and is the first term of J0123; J0081
                    ' itself gets J3501.
                    Dim w_J0081 As Decimal = Refer2("JISY08F22C", "J3502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J3502
                    ' Holds J3508. It is written to J0088 and summed into J0121; J0085 itself gets
                    ' J3504.
                    Dim w_J0085 As Decimal = Refer2("JISY08F22C", "J3508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J3508
                    ' Holds J3509. It is written to J0089, summed into J0122, and subtracted in
                    ' J0123; J0086 itself gets J3505.
                    Dim w_J0086 As Decimal = Refer2("JISY08F22C", "J3509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J3509
                    Dim w_J0091 As Decimal = dr("tb1_J0091")                'J0091
                    Dim w_J0092 As Decimal = dr("tb1_J0092")                'J0092
                    Dim w_J0095 As Decimal = dr("tb1_J0095")                'J0095
                    Dim w_J0096 As Decimal = dr("tb1_J0096")                'J0096
                    ' J4502, J4508 and J4509 play the same roles for J0102, J0108/J0121 and
                    ' J0109/J0122/J0123 as J3502, J3508 and J3509 do above.
                    Dim w_J0101 As Decimal = Refer2("JISY08F22C", "J4502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J4502
                    Dim w_J0105 As Decimal = Refer2("JISY08F22C", "J4508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J4508
                    Dim w_J0106 As Decimal = Refer2("JISY08F22C", "J4509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")                 'J4509
                    Dim w_J0111 As Decimal = dr("tb1_J0111")                'J0111
                    Dim w_J0112 As Decimal = dr("tb1_J0112")                'J0112
                    Dim w_J0115 As Decimal = dr("tb1_J0115")                'J0115
                    Dim w_J0116 As Decimal = dr("tb1_J0116")                'J0116
                    Dim w_J0131 As Decimal = dr("tb1_J0131")                'J0131
                    Dim w_J0132 As Decimal = dr("tb1_J0132")                'J0132
                    Dim w_J0135 As Decimal = dr("tb1_J0135")                'J0135
                    Dim w_J0136 As Decimal = dr("tb1_J0136")                'J0136
                    Dim w_J0141 As Decimal = dr("tb1_J0141")                'J0141
                    Dim w_J0142 As Decimal = dr("tb1_J0142")                'J0142
                    Dim w_J0145 As Decimal = dr("tb1_J0145")                'J0145
                    Dim w_J0146 As Decimal = dr("tb1_J0146")                'J0146
                    Dim w_J0147 As Decimal = dr("tb1_J0147")                'J0147
                    Dim w_J0161 As Decimal = dr("tb1_J0161")                'J0161
                    Dim w_J0162 As Decimal = dr("tb1_J0162")                'J0162
                    Dim w_J0165 As Decimal = dr("tb1_J0165")                'J0165
                    Dim w_J0166 As Decimal = dr("tb1_J0166")                'J0166
                    Dim w_J0171 As Decimal = dr("tb1_J0171")                'J0171
                    Dim w_J0172 As Decimal = dr("tb1_J0172")                'J0172
                    Dim w_J0175 As Decimal = dr("tb1_J0175")                'J0175
                    Dim w_J0176 As Decimal = dr("tb1_J0176")                'J0176
                    Dim w_J0177 As Decimal = dr("tb1_J0177")                'J0177
                    '
                    Dim w_Hbritu As Decimal                                 'J0001
                    ' These locals are only declared here and are filled by the calculations
                    ' below. They hold intermediate values so that later sums can reuse them.
                    Dim w_J0018 As Decimal                                  'J0018
                    Dim w_J0019 As Decimal                                  'J0019
                    Dim w_J0038 As Decimal                                  'J0038
                    Dim w_J0039 As Decimal                                  'J0039
                    Dim w_J0058 As Decimal                                  'J0058
                    Dim w_J0059 As Decimal                                  'J0059
                    Dim w_J0061 As Decimal                                  'J0061
                    Dim w_J0062 As Decimal                                  'J0062
                    Dim w_J0078 As Decimal                                  'J0078
                    Dim w_J0079 As Decimal                                  'J0079
                    Dim w_J0098 As Decimal                                  'J0098
                    Dim w_J0099 As Decimal                                  'J0099
                    Dim w_J0118 As Decimal                                  'J0118
                    Dim w_J0119 As Decimal                                  'J0119
                    Dim w_J0121 As Decimal                                  'J0121
                    Dim w_J0122 As Decimal                                  'J0122
                    Dim w_J0138 As Decimal                                  'J0138
                    ' J0139 is built from two parts that are rounded separately: a 9/10 part and a
                    ' rate part.
                    Dim w_J0139a As Decimal                                 'J0139 (9割分)
                    Dim w_J0139b As Decimal                                 'J0139 (率分)
                    Dim w_J0139 As Decimal                                  'J0139
                    Dim w_J0148 As Decimal                                  'J0148
                    Dim w_J0149 As Decimal                                  'J0149
                    Dim w_J0151 As Decimal                                  'J0151
                    Dim w_J0152 As Decimal                                  'J0152
                    Dim w_J0168 As Decimal                                  'J0168
                    Dim w_J0169 As Decimal                                  'J0169
                    Dim w_J0178 As Decimal                                  'J0178
                    Dim w_J0179 As Decimal                                  'J0179
                    Dim w_J0181 As Decimal                                  'J0181
                    Dim w_J0182 As Decimal                                  'J0182
                    Dim w_J0191 As Decimal                                  'J0191
                    Dim w_J0192 As Decimal                                  'J0192

                    ' Rate used by J0139 and J0169, also stored in J0001. HCD 1..299 uses 基礎率
                    ' 区分コード 09, and HCD 300..887 uses 区分コード 13. The trailing 0 branch cannot be
                    ' reached under this query's HCD filter. Only the chosen Refer2 call runs,
                    ' because the If operator evaluates just one branch.
                    w_Hbritu = If(w_HCD >= 1 And w_HCD <= 299, Refer2("基礎率", "率", "年度 = '" & w_NENDO & "' And 区分コード = 09", ""), If(w_HCD >= 300 And w_HCD <= 887, Refer2("基礎率", "率", "年度 = '" & w_NENDO & "' And 区分コード = 13", ""), 0))
                    '
                    w_J0018 = w_J0011 - w_J0015
                    ' The J0019 pattern adds a third column to the second, unlike
                    ' J0079/J0099/J0119, which copy the second column alone.
                    w_J0019 = w_J0012 + w_J0017
                    w_J0038 = w_J0031 - w_J0035
                    ' Takes 9/10 of J0038, rounded down to 0 places, and adds J0037. For example,
                    ' J0031 = 1005 and J0035 = 0 give J0038 = 1005, so 904.5 becomes 904; with
                    ' J0037 = 6 the result is 910. The rounded value passes through a grouped,
                    ' no-decimal string before being converted back.
                    w_J0039 = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(w_J0038 * 9 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(w_J0037)
                    w_J0058 = w_J0051 - w_J0055
                    w_J0059 = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(w_J0058 * 9 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(w_J0057)
                    ' Group total of five differences: three from the row and two from JISY08F22C
                    ' (J1508, J2508). J0062 sums the matching second values.
                    w_J0061 = w_J0018 + w_J0028 + w_J0038 + w_J0048 + w_J0058
                    w_J0062 = w_J0019 + w_J0029 + w_J0039 + w_J0049 + w_J0059
                    w_J0078 = w_J0071 - w_J0075
                    ' No addend is applied here, so J0079 is just J0072.
                    w_J0079 = w_J0072
                    w_J0098 = w_J0091 - w_J0095
                    w_J0099 = w_J0092
                    w_J0118 = w_J0111 - w_J0115
                    w_J0119 = w_J0112
                    ' Second group total. It mixes row differences with J3508/J4508 from
                    ' JISY08F22C, and J0122 does the same with J3509/J4509.
                    w_J0121 = w_J0078 + w_J0085 + w_J0098 + w_J0105 + w_J0118
                    w_J0122 = w_J0079 + w_J0086 + w_J0099 + w_J0106 + w_J0119
                    w_J0138 = w_J0131 - w_J0135
                    ' The 9/10 part, rounded down on its own.
                    w_J0139a = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_J0138 * 9 / 10, 0, enmRoundType.ROUND_DOWN)))
                    ' The rate part, J0138 times the 基礎率 rate, also rounded down on its own.
                    w_J0139b = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_J0138 * w_Hbritu, 0, enmRoundType.ROUND_DOWN)))
                    ' Because each part is floored separately, the sum can be lower than flooring
                    ' once. With J0138 = 15 and a rate of 0.05: 13.5 gives 13, and 0.75 gives 0,
                    ' so J0139 = 13.
                    w_J0139 = w_J0139a + w_J0139b
                    w_J0148 = w_J0141 - w_J0145
                    w_J0149 = w_J0142 + w_J0147
                    w_J0151 = w_J0138 + w_J0148
                    w_J0152 = w_J0139 + w_J0149
                    w_J0168 = w_J0161 - w_J0165
                    ' Unlike J0139, the 0.9 share and the rate are added first and the product is
                    ' rounded down once, in Double. With J0168 = 15 and a rate of 0.05: 15 × 0.95
                    ' = 14.25 gives 14, one more than the split rounding gives for J0139.
                    w_J0169 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(CDbl(w_J0168) * (0.9 + CDbl(w_Hbritu))), 0, enmRoundType.ROUND_DOWN)))
                    w_J0178 = w_J0171 - w_J0175
                    w_J0179 = w_J0172 + w_J0177
                    w_J0181 = w_J0168 + w_J0178
                    w_J0182 = w_J0169 + w_J0179
                    ' Grand totals over the four group totals. J0191 is also the divisor of J0193.
                    w_J0191 = w_J0061 + w_J0121 + w_J0151 + w_J0181
                    w_J0192 = w_J0062 + w_J0122 + w_J0152 + w_J0182

                    ' The UPDATE is rebuilt from the values read before any write. Several columns
                    ' repeat the arithmetic above instead of reusing the locals, so a formula
                    ' change must be made in both places to keep the stored columns and the
                    ' dependent sums consistent.
                    Dim w_sql_update As String = ""
                    'UPDATE
                    w_sql_update = "UPDATE JISY0812A SET "
                    ' Stores the rate actually used, so J0139 and J0169 can be traced back to it.
                    w_sql_update &= " J0001 =  " & w_Hbritu
                    '
                    w_sql_update &= ",J0013 =  " & w_J0011 - w_J0012 - w_J0015 - w_J0016              'J0013
                    w_sql_update &= ",J0018 =  " & w_J0011 - w_J0015               'J0018
                    w_sql_update &= ",J0019 =  " & w_J0012 + w_J0017               'J0019
                    ' This is a fresh Refer2 call for J1501. It is separate from w_J0021, which
                    ' holds J1502 and goes into J0022.
                    w_sql_update &= ",J0021 =  " & Refer2("JISY08F22C", "J1501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0021
                    w_sql_update &= ",J0022 =  " & w_J0021               'J0022
                    w_sql_update &= ",J0023 =  " & Refer2("JISY08F22C", "J1503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0023
                    ' J0025 and J0026 come from J1504 and J1505 through new lookups. J0027 gets
                    ' w_J0025, which is J1506.
                    w_sql_update &= ",J0025 =  " & Refer2("JISY08F22C", "J1504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0025
                    w_sql_update &= ",J0026 =  " & Refer2("JISY08F22C", "J1505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0026
                    w_sql_update &= ",J0027 =  " & w_J0025               'J0027
                    ' J0028 and J0029 store the J1508/J1509 lookups unchanged, the same values
                    ' that were summed into J0061/J0062.
                    w_sql_update &= ",J0028 =  " & w_J0028               'J0028
                    w_sql_update &= ",J0029 =  " & w_J0029               'J0029
                    w_sql_update &= ",J0033 =  " & w_J0031 - w_J0032 - w_J0035 - w_J0036              'J0033
                    w_sql_update &= ",J0038 =  " & w_J0031 - w_J0035               'J0038
                    w_sql_update &= ",J0039 =  " & w_J0039               'J0039
                    w_sql_update &= ",J0041 =  " & Refer2("JISY08F22C", "J2501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0041
                    w_sql_update &= ",J0042 =  " & w_J0042               'J0042
                    w_sql_update &= ",J0043 =  " & Refer2("JISY08F22C", "J2503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0043
                    w_sql_update &= ",J0045 =  " & Refer2("JISY08F22C", "J2504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0045
                    w_sql_update &= ",J0046 =  " & Refer2("JISY08F22C", "J2505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0046
                    w_sql_update &= ",J0047 =  " & w_J0047               'J0047
                    w_sql_update &= ",J0048 =  " & w_J0048               'J0048
                    w_sql_update &= ",J0049 =  " & w_J0049               'J0049
                    w_sql_update &= ",J0053 =  " & w_J0051 - w_J0052 - w_J0055 - w_J0056              'J0053
                    w_sql_update &= ",J0058 =  " & w_J0051 - w_J0055               'J0058
                    w_sql_update &= ",J0059 =  " & w_J0059               'J0059
                    w_sql_update &= ",J0061 =  " & w_J0018 + w_J0028 + w_J0038 + w_J0048 + w_J0058               'J0061
                    w_sql_update &= ",J0062 =  " & w_J0019 + w_J0029 + w_J0039 + w_J0049 + w_J0059               'J0062
                    ' Set only for HCD 1..299, otherwise 0. It combines the JISY08F22C lookups:
                    ' J1502 + J1506 - J1509 + (J2502 + J2506 - J2509). For example, 100 + 50 - 30
                    ' + (20 + 10 - 5) = 145.
                    w_sql_update &= ",J0063 =  " & If(w_HCD >= 1 And w_HCD <= 299, w_J0021 + w_J0025 - w_J0029 + (w_J0042 + w_J0047 - w_J0049), 0)               'J0063
                    w_sql_update &= ",J0073 =  " & w_J0071 - w_J0072 - w_J0075 - w_J0076               'J0073
                    w_sql_update &= ",J0078 =  " & w_J0071 - w_J0075               'J0078
                    w_sql_update &= ",J0079 =  " & w_J0072               'J0079
                    w_sql_update &= ",J0081 =  " & Refer2("JISY08F22C", "J3501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0081
                    w_sql_update &= ",J0082 =  " & w_J0081               'J0082
                    w_sql_update &= ",J0083 =  " & Refer2("JISY08F22C", "J3503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0083
                    ' J0085 and J0086 are written from J3504 and J3505. The J0121/J0122 sums use
                    ' the J3508/J3509 values held in w_J0085/w_J0086.
                    w_sql_update &= ",J0085 =  " & Refer2("JISY08F22C", "J3504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0085
                    w_sql_update &= ",J0086 =  " & Refer2("JISY08F22C", "J3505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0086
                    ' J0088 and J0089 receive the J3508 and J3509 lookups.
                    w_sql_update &= ",J0088 =  " & w_J0085               'J0088
                    w_sql_update &= ",J0089 =  " & w_J0086               'J0089
                    w_sql_update &= ",J0093 =  " & w_J0091 - w_J0092 - w_J0095 - w_J0096              'J0093
                    w_sql_update &= ",J0098 =  " & w_J0091 - w_J0095               'J0098
                    w_sql_update &= ",J0099 =  " & w_J0092               'J0099
                    w_sql_update &= ",J0101 =  " & Refer2("JISY08F22C", "J4501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0101
                    w_sql_update &= ",J0102 =  " & w_J0101               'J0102
                    w_sql_update &= ",J0103 =  " & Refer2("JISY08F22C", "J4503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0103
                    w_sql_update &= ",J0105 =  " & Refer2("JISY08F22C", "J4504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0105
                    w_sql_update &= ",J0106 =  " & Refer2("JISY08F22C", "J4505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")           'J0106
                    w_sql_update &= ",J0108 =  " & w_J0105               'J0108
                    w_sql_update &= ",J0109 =  " & w_J0106               'J0109
                    w_sql_update &= ",J0113 =  " & w_J0111 - w_J0112 - w_J0115 - w_J0116              'J0113
                    w_sql_update &= ",J0118 =  " & w_J0111 - w_J0115               'J0118
                    w_sql_update &= ",J0119 =  " & w_J0112               'J0119
                    w_sql_update &= ",J0121 =  " & w_J0078 + w_J0085 + w_J0098 + w_J0105 + w_J0118               'J0121
                    w_sql_update &= ",J0122 =  " & w_J0079 + w_J0086 + w_J0099 + w_J0106 + w_J0119               'J0122
                    ' Set only for HCD 1..299, otherwise 0. It equals J3502 - J3509 + (J4502 -
                    ' J4509) from JISY08F22C.
                    w_sql_update &= ",J0123 =  " & If(w_HCD >= 1 And w_HCD <= 299, w_J0081 - w_J0086 + (w_J0101 - w_J0106), 0)               'J0123
                    w_sql_update &= ",J0133 =  " & w_J0131 - w_J0132 - w_J0135 - w_J0136              'J0133
                    w_sql_update &= ",J0138 =  " & w_J0131 - w_J0135               'J0138
                    ' Writes the split-rounded J0139 from the 9/10 and rate parts computed above.
                    w_sql_update &= ",J0139 =  " & w_J0139               'J0139
                    w_sql_update &= ",J0143 =  " & w_J0141 - w_J0142 - w_J0145 - w_J0146              'J0143
                    w_sql_update &= ",J0148 =  " & w_J0141 - w_J0145               'J0148
                    w_sql_update &= ",J0149 =  " & w_J0142 + w_J0147               'J0149
                    w_sql_update &= ",J0151 =  " & w_J0138 + w_J0148               'J0151
                    w_sql_update &= ",J0152 =  " & w_J0139 + w_J0149               'J0152
                    w_sql_update &= ",J0163 =  " & w_J0161 - w_J0162 - w_J0165 - w_J0166              'J0163
                    w_sql_update &= ",J0168 =  " & w_J0161 - w_J0165               'J0168
                    ' Writes the once-rounded J0169 computed above.
                    w_sql_update &= ",J0169 =  " & w_J0169               'J0169
                    w_sql_update &= ",J0173 =  " & w_J0171 - w_J0172 - w_J0175 - w_J0176              'J0173
                    w_sql_update &= ",J0178 =  " & w_J0171 - w_J0175               'J0178
                    w_sql_update &= ",J0179 =  " & w_J0172 + w_J0177               'J0179
                    w_sql_update &= ",J0181 =  " & w_J0168 + w_J0178               'J0181
                    w_sql_update &= ",J0182 =  " & w_J0169 + w_J0179               'J0182
                    w_sql_update &= ",J0191 =  " & w_J0061 + w_J0121 + w_J0151 + w_J0181               'J0191
                    w_sql_update &= ",J0192 =  " & w_J0062 + w_J0122 + w_J0152 + w_J0182               'J0192
                    ' Ratio of the two grand totals, rounded with ROUND_OFF to 8 places and
                    ' formatted with exactly 8 decimals. A zero J0191 writes 0 instead of
                    ' dividing. For example, J0192 = 3 and J0191 = 7 give 0.42857143.
                    w_sql_update &= ",J0193 =  " & If(w_J0191 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(w_J0192 / w_J0191, 8, enmRoundType.ROUND_OFF)))               'J0193
                    ' PKSEQ from the selected row identifies the single record to overwrite.
                    w_sql_update &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One UPDATE is issued per row inside the loop. If a later row fails, the rows
                    ' already updated stay written, because nothing in this method reverses them.
                    _database.ExecuteSql(w_sql_update)
                    '
                End While
            End If
            ' Reached only after the loop finishes, including the case where no rows matched.
            flag = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner one, so callers see where the recalculation failed.
            Throw New Exception("J07022更 " & ex.Message, ex)
        Finally
            ' Runs whether the loop finished or threw, releasing the reader that ExecuteSql2
            ' opened.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Only True can come back from here; every failure leaves through the rethrow above.
        Return flag


    End Function
End Class
