' Recomputes the derived and total columns of JISY08K7 rows whose KBN is '7311' and writes them
' back one row at a time. J070311更 selects the rows, reads the stored input counts from each one,
' and fetches matching amounts from JISY08KF732 and a rate from 基礎率 through Refer2. It then
' derives subtotals, block totals and a grand ratio, and issues one UPDATE per row keyed by PKSEQ.
' The loop relies on the class members FiscalYear, PrefectureNumber, InsurerNumber, _database and
' _common being set before the call.
Imports Microsoft.AspNet.Identity
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web

Partial Public Class ClsKousinJ
#Region "更新"
    ''' <summary>
    ''' Returns True once every selected row has been updated, and throws on any failure. gikbn1
    ''' picks the row set: 0 limits the query to the single insurer InsurerNumber, and 1 takes every
    ''' insurer flagged SEL = 1 in 保険者マスタ. Any other value matches neither branch of the WHERE
    ''' clause, so nothing is updated and True is still returned.
    ''' </summary>
    Public Function J070311更(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so that the Finally block can dispose it whichever way the Try
        ' exits.
        Dim reader As OdbcDataReader = Nothing
        ' Starts as False but is never returned as False, because every failure path rethrows
        ' instead of falling through to Return.
        Dim rtn As Boolean = False
        Dim strSQL As String


        ' Each column gets a tb1_ alias, and the loop below reads values only by these aliases. A
        ' column added here must be read as "tb1_" plus its name.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.KBN as tb1_KBN"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0012 as tb1_J0012"
        strSQL &= ",tb1.J0013 as tb1_J0013"
        strSQL &= ",tb1.J0015 as tb1_J0015"
        strSQL &= ",tb1.J0016 as tb1_J0016"
        strSQL &= ",tb1.J0017 as tb1_J0017"
        strSQL &= ",tb1.J0018 as tb1_J0018"
        strSQL &= ",tb1.J0019 as tb1_J0019"
        strSQL &= ",tb1.J0021 as tb1_J0021"
        strSQL &= ",tb1.J0022 as tb1_J0022"
        strSQL &= ",tb1.J0023 as tb1_J0023"
        strSQL &= ",tb1.J0025 as tb1_J0025"
        strSQL &= ",tb1.J0026 as tb1_J0026"
        strSQL &= ",tb1.J0027 as tb1_J0027"
        strSQL &= ",tb1.J0028 as tb1_J0028"
        strSQL &= ",tb1.J0029 as tb1_J0029"
        strSQL &= ",tb1.J0031 as tb1_J0031"
        strSQL &= ",tb1.J0032 as tb1_J0032"
        strSQL &= ",tb1.J0033 as tb1_J0033"
        strSQL &= ",tb1.J0035 as tb1_J0035"
        strSQL &= ",tb1.J0036 as tb1_J0036"
        strSQL &= ",tb1.J0037 as tb1_J0037"
        strSQL &= ",tb1.J0038 as tb1_J0038"
        strSQL &= ",tb1.J0039 as tb1_J0039"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0043 as tb1_J0043"
        strSQL &= ",tb1.J0045 as tb1_J0045"
        strSQL &= ",tb1.J0046 as tb1_J0046"
        strSQL &= ",tb1.J0047 as tb1_J0047"
        strSQL &= ",tb1.J0048 as tb1_J0048"
        strSQL &= ",tb1.J0049 as tb1_J0049"
        strSQL &= ",tb1.J0051 as tb1_J0051"
        strSQL &= ",tb1.J0052 as tb1_J0052"
        strSQL &= ",tb1.J0053 as tb1_J0053"
        strSQL &= ",tb1.J0055 as tb1_J0055"
        strSQL &= ",tb1.J0056 as tb1_J0056"
        strSQL &= ",tb1.J0057 as tb1_J0057"
        strSQL &= ",tb1.J0058 as tb1_J0058"
        strSQL &= ",tb1.J0059 as tb1_J0059"
        strSQL &= ",tb1.J0061 as tb1_J0061"
        strSQL &= ",tb1.J0062 as tb1_J0062"
        strSQL &= ",tb1.J0063 as tb1_J0063"
        strSQL &= ",tb1.J0071 as tb1_J0071"
        strSQL &= ",tb1.J0072 as tb1_J0072"
        strSQL &= ",tb1.J0073 as tb1_J0073"
        strSQL &= ",tb1.J0075 as tb1_J0075"
        strSQL &= ",tb1.J0076 as tb1_J0076"
        strSQL &= ",tb1.J0078 as tb1_J0078"
        strSQL &= ",tb1.J0079 as tb1_J0079"
        strSQL &= ",tb1.J0081 as tb1_J0081"
        strSQL &= ",tb1.J0082 as tb1_J0082"
        strSQL &= ",tb1.J0083 as tb1_J0083"
        strSQL &= ",tb1.J0085 as tb1_J0085"
        strSQL &= ",tb1.J0086 as tb1_J0086"
        strSQL &= ",tb1.J0088 as tb1_J0088"
        strSQL &= ",tb1.J0089 as tb1_J0089"
        strSQL &= ",tb1.J0091 as tb1_J0091"
        strSQL &= ",tb1.J0092 as tb1_J0092"
        strSQL &= ",tb1.J0093 as tb1_J0093"
        strSQL &= ",tb1.J0095 as tb1_J0095"
        strSQL &= ",tb1.J0096 as tb1_J0096"
        strSQL &= ",tb1.J0098 as tb1_J0098"
        strSQL &= ",tb1.J0099 as tb1_J0099"
        strSQL &= ",tb1.J0101 as tb1_J0101"
        strSQL &= ",tb1.J0102 as tb1_J0102"
        strSQL &= ",tb1.J0103 as tb1_J0103"
        strSQL &= ",tb1.J0105 as tb1_J0105"
        strSQL &= ",tb1.J0106 as tb1_J0106"
        strSQL &= ",tb1.J0108 as tb1_J0108"
        strSQL &= ",tb1.J0109 as tb1_J0109"
        strSQL &= ",tb1.J0111 as tb1_J0111"
        strSQL &= ",tb1.J0112 as tb1_J0112"
        strSQL &= ",tb1.J0113 as tb1_J0113"
        strSQL &= ",tb1.J0115 as tb1_J0115"
        strSQL &= ",tb1.J0116 as tb1_J0116"
        strSQL &= ",tb1.J0118 as tb1_J0118"
        strSQL &= ",tb1.J0119 as tb1_J0119"
        strSQL &= ",tb1.J0121 as tb1_J0121"
        strSQL &= ",tb1.J0122 as tb1_J0122"
        strSQL &= ",tb1.J0123 as tb1_J0123"
        strSQL &= ",tb1.J0131 as tb1_J0131"
        strSQL &= ",tb1.J0132 as tb1_J0132"
        strSQL &= ",tb1.J0133 as tb1_J0133"
        strSQL &= ",tb1.J0135 as tb1_J0135"
        strSQL &= ",tb1.J0136 as tb1_J0136"
        strSQL &= ",tb1.J0137 as tb1_J0137"
        strSQL &= ",tb1.J0138 as tb1_J0138"
        strSQL &= ",tb1.J0139 as tb1_J0139"
        strSQL &= ",tb1.J0141 as tb1_J0141"
        strSQL &= ",tb1.J0142 as tb1_J0142"
        strSQL &= ",tb1.J0143 as tb1_J0143"
        strSQL &= ",tb1.J0145 as tb1_J0145"
        strSQL &= ",tb1.J0146 as tb1_J0146"
        strSQL &= ",tb1.J0147 as tb1_J0147"
        strSQL &= ",tb1.J0148 as tb1_J0148"
        strSQL &= ",tb1.J0149 as tb1_J0149"
        strSQL &= ",tb1.J0151 as tb1_J0151"
        strSQL &= ",tb1.J0152 as tb1_J0152"
        strSQL &= ",tb1.J0161 as tb1_J0161"
        strSQL &= ",tb1.J0162 as tb1_J0162"
        strSQL &= ",tb1.J0163 as tb1_J0163"
        strSQL &= ",tb1.J0165 as tb1_J0165"
        strSQL &= ",tb1.J0166 as tb1_J0166"
        strSQL &= ",tb1.J0167 as tb1_J0167"
        strSQL &= ",tb1.J0168 as tb1_J0168"
        strSQL &= ",tb1.J0169 as tb1_J0169"
        strSQL &= ",tb1.J0171 as tb1_J0171"
        strSQL &= ",tb1.J0172 as tb1_J0172"
        strSQL &= ",tb1.J0173 as tb1_J0173"
        strSQL &= ",tb1.J0175 as tb1_J0175"
        strSQL &= ",tb1.J0176 as tb1_J0176"
        strSQL &= ",tb1.J0177 as tb1_J0177"
        strSQL &= ",tb1.J0178 as tb1_J0178"
        strSQL &= ",tb1.J0179 as tb1_J0179"
        strSQL &= ",tb1.J0181 as tb1_J0181"
        strSQL &= ",tb1.J0182 as tb1_J0182"
        strSQL &= ",tb1.J0191 as tb1_J0191"
        strSQL &= ",tb1.J0192 as tb1_J0192"
        strSQL &= ",tb1.J0193 as tb1_J0193"

        ' The filter keeps one fiscal year and one TCD, then applies the gikbn1 switch. The
        ' literal gikbn1 = 0 or gikbn1 = 1 tests turn each OR branch on or off. Both branches are
        ' further limited to HCD 300 through 887 inclusive and KBN '7311'.
        strSQL &= " from JISY08K7 as tb1"
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "'" _
                           & "  and  tb1.TCD =  " & PrefectureNumber.ToString & "" _
                           & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "" _
                           & "  and   " & gikbn1.ToString & " = 0)" _
                           & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                           & " and  HCD = tb1.HCD)  = 1" _
                           & "  and   " & gikbn1.ToString & "= 1))" _
                           & "  and  tb1.HCD between 300 and 887" _
                           & "  and  tb1.KBN = '7311' "

        Try

            ' The reader stays open for the whole loop, while each row's UPDATE is sent separately
            ' through _database.ExecuteSql.
            reader = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the method still reports success.
            If reader.HasRows Then

                ' Read advances to the next row and returns False after the last one, so each
                ' selected row is processed exactly once.
                Do Until reader.Read = False

                    ' NENDO is converted to Date here and later concatenated into the 基礎率 lookup.
                    ' A NULL or non-date value throws here and aborts the whole run through the
                    ' Catch.
                    Dim our_nendo As Date = CType(reader("tb1_NENDO"), Date)
                    Dim our_kbn As String = CType(reader("tb1_KBN"), String)

                    ' Each CType to Decimal throws on a NULL column, so every input column read
                    ' below must hold a value in every selected row.
                    Dim our_J0011 As Decimal = CType(reader("tb1_J0011"), Decimal)
                    Dim our_J0012 As Decimal = CType(reader("tb1_J0012"), Decimal)
                    Dim our_J0015 As Decimal = CType(reader("tb1_J0015"), Decimal)
                    Dim our_J0016 As Decimal = CType(reader("tb1_J0016"), Decimal)
                    Dim our_J0017 As Decimal = CType(reader("tb1_J0017"), Decimal)

                    ' Each KF732 lookup uses the same key as the current row: NENDO, TCD, HCD and
                    ' the row's KBN. The values from J1508/J1509 feed both the block-1 totals and
                    ' the J0028/J0029 columns.
                    Dim our_J1508 As Decimal = Refer2("JISY08KF732", "J1508", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")
                    Dim our_J1509 As Decimal = Refer2("JISY08KF732", "J1509", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")

                    Dim our_J0031 As Decimal = CType(reader("tb1_J0031"), Decimal)
                    Dim our_J0032 As Decimal = CType(reader("tb1_J0032"), Decimal)
                    Dim our_J0035 As Decimal = CType(reader("tb1_J0035"), Decimal)
                    Dim our_J0036 As Decimal = CType(reader("tb1_J0036"), Decimal)
                    Dim our_J0037 As Decimal = CType(reader("tb1_J0037"), Decimal)

                    Dim our_J2508 As Decimal = Refer2("JISY08KF732", "J2508", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")
                    Dim our_J2509 As Decimal = Refer2("JISY08KF732", "J2509", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")

                    Dim our_J0051 As Decimal = CType(reader("tb1_J0051"), Decimal)
                    Dim our_J0052 As Decimal = CType(reader("tb1_J0052"), Decimal)
                    Dim our_J0055 As Decimal = CType(reader("tb1_J0055"), Decimal)
                    Dim our_J0056 As Decimal = CType(reader("tb1_J0056"), Decimal)
                    Dim our_J0057 As Decimal = CType(reader("tb1_J0057"), Decimal)

                    Dim our_J0071 As Decimal = CType(reader("tb1_J0071"), Decimal)
                    Dim our_J0072 As Decimal = CType(reader("tb1_J0072"), Decimal)
                    Dim our_J0075 As Decimal = CType(reader("tb1_J0075"), Decimal)
                    Dim our_J0076 As Decimal = CType(reader("tb1_J0076"), Decimal)

                    Dim our_J3508 As Decimal = Refer2("JISY08KF732", "J3508", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")
                    Dim our_J3509 As Decimal = Refer2("JISY08KF732", "J3509", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")

                    Dim our_J0091 As Decimal = CType(reader("tb1_J0091"), Decimal)
                    Dim our_J0092 As Decimal = CType(reader("tb1_J0092"), Decimal)
                    Dim our_J0095 As Decimal = CType(reader("tb1_J0095"), Decimal)
                    Dim our_J0096 As Decimal = CType(reader("tb1_J0096"), Decimal)

                    Dim our_J4508 As Decimal = Refer2("JISY08KF732", "J4508", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")
                    Dim our_J4509 As Decimal = Refer2("JISY08KF732", "J4509", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "")

                    Dim our_J0111 As Decimal = CType(reader("tb1_J0111"), Decimal)
                    Dim our_J0112 As Decimal = CType(reader("tb1_J0112"), Decimal)
                    Dim our_J0115 As Decimal = CType(reader("tb1_J0115"), Decimal)
                    Dim our_J0116 As Decimal = CType(reader("tb1_J0116"), Decimal)

                    Dim our_J0131 As Decimal = CType(reader("tb1_J0131"), Decimal)
                    Dim our_J0132 As Decimal = CType(reader("tb1_J0132"), Decimal)
                    Dim our_J0135 As Decimal = CType(reader("tb1_J0135"), Decimal)
                    Dim our_J0136 As Decimal = CType(reader("tb1_J0136"), Decimal)

                    Dim our_J0141 As Decimal = CType(reader("tb1_J0141"), Decimal)
                    Dim our_J0142 As Decimal = CType(reader("tb1_J0142"), Decimal)
                    Dim our_J0145 As Decimal = CType(reader("tb1_J0145"), Decimal)
                    Dim our_J0146 As Decimal = CType(reader("tb1_J0146"), Decimal)
                    Dim our_J0147 As Decimal = CType(reader("tb1_J0147"), Decimal)

                    Dim our_J0161 As Decimal = CType(reader("tb1_J0161"), Decimal)
                    Dim our_J0162 As Decimal = CType(reader("tb1_J0162"), Decimal)
                    Dim our_J0165 As Decimal = CType(reader("tb1_J0165"), Decimal)
                    Dim our_J0166 As Decimal = CType(reader("tb1_J0166"), Decimal)

                    Dim our_J0171 As Decimal = CType(reader("tb1_J0171"), Decimal)
                    Dim our_J0172 As Decimal = CType(reader("tb1_J0172"), Decimal)
                    Dim our_J0175 As Decimal = CType(reader("tb1_J0175"), Decimal)
                    Dim our_J0176 As Decimal = CType(reader("tb1_J0176"), Decimal)
                    Dim our_J0177 As Decimal = CType(reader("tb1_J0177"), Decimal)

                    ' The rate is looked up again for every row with 年度 equal to this row's NENDO
                    ' and 区分コード 13, then rounded to 8 decimal places. It is stored in J0001 and
                    ' used in the j0139 and j0169 calculations.
                    Dim j1501 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & our_nendo & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' jc is the first count minus the fifth (J0011 − J0015), and jd is the second
                    ' plus the seventh (J0012 + J0017). The blocks for J0031, J0051, J0141 and
                    ' J0171 repeat this pattern, except where a rate is applied instead.
                    Dim jc As Decimal = our_J0011 - our_J0015
                    Dim jd As Decimal = our_J0012 + our_J0017

                    ' For this block, and the J0051 block below, seventy percent of the net count
                    ' is rounded down to a whole number before J0037 is added. For example, J0031
                    ' = 1000 and J0035 = 13 give jh = 987; then 987 × 7 / 10 = 690.9 becomes 690,
                    ' and J0037 = 5 makes j0039 = 695.
                    Dim jh As Decimal = our_J0031 - our_J0035
                    Dim j0039 As Decimal = _common.Round((jh * 7) / 10, 0, enmRoundType.ROUND_DOWN) + our_J0037

                    Dim jj As Decimal = our_J0051 - our_J0055
                    Dim j0059 As Decimal = _common.Round((jj * 7) / 10, 0, enmRoundType.ROUND_DOWN) + our_J0057

                    ' Totals the first three blocks together with the KF732 extra amounts J1508
                    ' and J2508. j0062 adds the matching second-column values, so J0061 and J0062
                    ' each sum five parts.
                    Dim j0061 As Decimal = jc + our_J1508 + jh + our_J2508 + jj
                    Dim j0062 As Decimal = jd + our_J1509 + j0039 + our_J2509 + j0059

                    ' For the J0071, J0091 and J0111 blocks, the second figure is taken as the
                    ' stored J00x2 value alone, with no percentage or added column.
                    Dim jf As Decimal = our_J0071 - our_J0075
                    Dim jg As Decimal = our_J0072

                    Dim jl As Decimal = our_J0091 - our_J0095
                    Dim jm As Decimal = our_J0092

                    Dim jn As Decimal = our_J0111 - our_J0115
                    Dim jo As Decimal = our_J0112

                    ' The second group total combines the three blocks with the KF732 amounts
                    ' J3508 and J4508. Its pair j0122 uses J3509 and J4509.
                    Dim j0121 As Decimal = jf + our_J3508 + jl + our_J4508 + jn
                    Dim j0122 As Decimal = jg + our_J3509 + jm + our_J4509 + jo

                    ' The 70 percent part and the rate part are each rounded down separately
                    ' before being added. For jp = 15 and j1501 = 0.1, this gives 10 (from 10.5)
                    ' plus 1 (from 1.5), so j0139 = 11.
                    Dim jp As Decimal = our_J0131 - our_J0135
                    Dim j0139 As Decimal = _common.Round((jp * 7) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(jp * j1501, 0, enmRoundType.ROUND_DOWN)

                    Dim jr As Decimal = our_J0141 - our_J0145
                    Dim js As Decimal = our_J0142 + our_J0147

                    ' j0151 and j0152 sum the J0131 and J0141 blocks and are written to J0151 and
                    ' J0152.
                    Dim j0151 As Decimal = jp + jr
                    Dim j0152 As Decimal = j0139 + js

                    ' Here 0.7 and the rate are added first and rounded down only once. The same
                    ' jp = 15 and j1501 = 0.1 would give 12 instead of 11. Because 0.7 is a Double
                    ' literal, this product is evaluated as Double rather than Decimal.
                    Dim jo31 As Decimal = our_J0161 - our_J0165
                    Dim j0169 As Decimal = _common.Round(jo31 * (0.7 + j1501), 0, enmRoundType.ROUND_DOWN)

                    Dim jo33 As Decimal = our_J0171 - our_J0175
                    Dim jo34 As Decimal = our_J0172 + our_J0177

                    ' This pair sums the J0161 and J0171 blocks and is stored in J0181/J0182.
                    Dim j0181 As Decimal = jo31 + jo33
                    Dim j0182 As Decimal = j0169 + jo34

                    ' The grand totals add the four group totals j0061, j0121, j0151 and j0181,
                    ' and their second-column counterparts. j0192 is later divided by j0191 for
                    ' J0193.
                    Dim j0191 As Decimal = j0061 + j0121 + j0151 + j0181
                    Dim j0192 As Decimal = j0062 + j0122 + j0152 + j0182


                    Dim strSQL2 As String

                    ' The statement is rebuilt from scratch for every row, with each value
                    ' converted to text by concatenation.
                    strSQL2 = "UPDATE JISY08K7 SET "
                    strSQL2 &= " J0001 =  " & j1501 & "" '率
                    ' Each J00x3 column stores the first count less the second, fifth and sixth
                    ' counts of its block. It is not used in any of the totals.
                    strSQL2 &= ",J0013 =  " & our_J0011 - our_J0012 - our_J0015 - our_J0016 & ""
                    strSQL2 &= ",J0018 =  " & jc & ""
                    strSQL2 &= ",J0019 =  " & jd & ""
                    ' J0021 through J0027 copy J1501 through J1506 from the same JISY08KF732 row.
                    ' Each one is a separate Refer2 query, and the returned value is inserted into
                    ' the SQL text as is.
                    strSQL2 &= ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '上位世帯
                    strSQL2 &= ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" 'うち後期
                    strSQL2 &= ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '介94
                    strSQL2 &= ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '旧老人
                    strSQL2 &= ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '退職
                    strSQL2 &= ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '現役並

                    ' These write back the same J1508/J1509 amounts already added into j0061 and
                    ' j0062, so the stored totals agree with their stored parts.
                    strSQL2 &= ",J0028 =  " & our_J1508 & ""
                    strSQL2 &= ",J0029 =  " & our_J1509 & ""

                    strSQL2 &= ",J0033 =  " & our_J0031 - our_J0032 - our_J0035 - our_J0036 & ""
                    strSQL2 &= ",J0038 =  " & jh & ""
                    strSQL2 &= ",J0039 =  " & j0039 & ""
                    strSQL2 &= ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '上位世帯
                    strSQL2 &= ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" 'うち後期
                    strSQL2 &= ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '介94
                    strSQL2 &= ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '旧老人
                    strSQL2 &= ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '退職
                    strSQL2 &= ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '現役並

                    strSQL2 &= ",J0048 =  " & our_J2508 & ""
                    strSQL2 &= ",J0049 =  " & our_J2509 & ""

                    strSQL2 &= ",J0053 =  " & our_J0051 - our_J0052 - our_J0055 - our_J0056 & ""
                    strSQL2 &= ",J0058 =  " & jj & ""
                    strSQL2 &= ",J0059 =  " & j0059 & ""
                    strSQL2 &= ",J0061 =  " & j0061 & ""
                    strSQL2 &= ",J0062 =  " & j0062 & ""
                    ' J0063 is always reset to zero on each update, and J0123 is reset the same
                    ' way below.
                    strSQL2 &= ",J0063 =  " & 0 & ""

                    strSQL2 &= ",J0073 =  " & our_J0071 - our_J0072 - our_J0075 - our_J0076 & ""
                    strSQL2 &= ",J0078 =  " & jf & ""
                    strSQL2 &= ",J0079 =  " & jg & ""
                    ' This group copies only five KF732 columns, J3501 to J3505, into J0081 to
                    ' J0086. The J4501 group below does the same.
                    strSQL2 &= ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '上位世帯
                    strSQL2 &= ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" 'うち後期
                    strSQL2 &= ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '介94
                    strSQL2 &= ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '旧老人
                    strSQL2 &= ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '退職

                    strSQL2 &= ",J0088 =  " & our_J3508 & ""
                    strSQL2 &= ",J0089 =  " & our_J3509 & ""

                    strSQL2 &= ",J0093 =  " & our_J0091 - our_J0092 - our_J0095 - our_J0096 & ""
                    strSQL2 &= ",J0098 =  " & jl & ""
                    strSQL2 &= ",J0099 =  " & jm & ""
                    strSQL2 &= ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '上位世帯
                    strSQL2 &= ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" 'うち後期
                    strSQL2 &= ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '介94
                    strSQL2 &= ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '旧老人
                    strSQL2 &= ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = '" & our_kbn & "'", "") & "" '退職

                    strSQL2 &= ",J0108 =  " & our_J4508 & ""
                    strSQL2 &= ",J0109 =  " & our_J4509 & ""

                    strSQL2 &= ",J0113 =  " & our_J0111 - our_J0112 - our_J0115 - our_J0116 & ""
                    strSQL2 &= ",J0118 =  " & jn & ""
                    strSQL2 &= ",J0119 =  " & jo & ""
                    strSQL2 &= ",J0121 =  " & j0121 & ""
                    strSQL2 &= ",J0122 =  " & j0122 & ""
                    strSQL2 &= ",J0123 =  " & 0 & ""

                    ' The J0131 block stores jp in J0138 and the rate-adjusted j0139 in J0139.
                    strSQL2 &= ",J0133 =  " & our_J0131 - our_J0132 - our_J0135 - our_J0136 & ""
                    strSQL2 &= ",J0138 =  " & jp & ""
                    strSQL2 &= ",J0139 =  " & j0139 & ""

                    strSQL2 &= ",J0143 =  " & our_J0141 - our_J0142 - our_J0145 - our_J0146 & ""
                    strSQL2 &= ",J0148 =  " & jr & ""
                    strSQL2 &= ",J0149 =  " & js & ""

                    strSQL2 &= ",J0151 =  " & j0151 & "" '合計
                    strSQL2 &= ",J0152 =  " & j0152 & "" '合計

                    ' The J0161 block stores jo31 in J0168 and the single-rounded j0169 in J0169.
                    strSQL2 &= ",J0163 =  " & our_J0161 - our_J0162 - our_J0165 - our_J0166 & ""
                    strSQL2 &= ",J0168 =  " & jo31 & ""
                    strSQL2 &= ",J0169 =  " & j0169 & ""

                    strSQL2 &= ",J0173 =  " & our_J0171 - our_J0172 - our_J0175 - our_J0176 & ""
                    strSQL2 &= ",J0178 =  " & jo33 & ""
                    strSQL2 &= ",J0179 =  " & jo34 & ""

                    strSQL2 &= ",J0181 =  " & j0181 & "" '保険料率算定の総数
                    strSQL2 &= ",J0182 =  " & j0182 & "" '保険料率算定の総数
                    strSQL2 &= ",J0191 =  " & j0191 & "" '所得係数の総数
                    strSQL2 &= ",J0192 =  " & j0192 & "" '所得係数の総数
                    ' When j0191 is zero the ratio is written as 0, which avoids division by zero.
                    ' Otherwise it is rounded to 8 places; for example, j0192 = 500 and j0191 =
                    ' 400 give 1.25.
                    strSQL2 &= ",J0193 =  " & If(j0191 = 0, 0, _common.Round(j0192 / j0191, 8, enmRoundType.ROUND_OFF)) & ""

                    ' Keying on PKSEQ confines each UPDATE to the row currently under the reader.
                    strSQL2 += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' Each row is written as soon as its statement is built, and this method opens
                    ' no transaction. Rows updated before a later failure therefore keep their new
                    ' values.
                    _database.ExecuteSql(strSQL2)

                Loop

            End If


            ' This line is reached only after every row has been updated without an exception.
            rtn = True

            ' Exit Try skips to the Finally block and then to Return.
            Exit Try
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J070311更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It is still Nothing if
            ' ExecuteSql2 itself threw.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        ' rtn is always True when this line runs.
        Return rtn

    End Function


#End Region

End Class
