' Recalculates the derived columns of JISY08K7 rows with KBN '7415' for the current FiscalYear and
' PrefectureNumber, as the header comment describes it: 更新処理（進捗状況ファイル）. J070415更 opens one ODBC
' reader over the matching rows. For each row it reads the stored figures, pulls further figures
' from JISY08KF742 and a rate from 基礎率 through Refer2, and derives differences, subtotals, grand
' totals and a ratio. It writes these back with a single UPDATE keyed on that row's PKSEQ. The
' method depends on the class members _database, _common, FiscalYear, PrefectureNumber,
' InsurerNumber and Refer2, and it issues each UPDATE while the reader is still open.
Option Explicit On
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class ClsKousinJ
    '
    '   更新処理（進捗状況ファイル）
    '
    Public Function J070415更(ByVal gikbn1 As Int32) As Boolean

        ' Starting at Nothing lets the Finally block test the reader even when ExecuteSql2 throws
        ' before anything is assigned.
        Dim dr As OdbcDataReader = Nothing
        ' The False default is never returned by a normal exit: every path either reaches the True
        ' assignment after the loop or leaves through the rethrow in the Catch block.
        J070415更 = False

        ' Every selected column gets a tb1_ alias, and the loop reads reader fields only by these
        ' alias names. Renaming or dropping an alias therefore needs the matching dr("tb1_...")
        ' lookup changed as well, or the read fails at run time.
        Dim SqlString As String = "select "

        SqlString &= " tb1.PKSEQ as tb1_PKSEQ"
        SqlString &= ",tb1.NENDO as tb1_NENDO"
        SqlString &= ",tb1.TUKI as tb1_TUKI"
        SqlString &= ",tb1.TCD as tb1_TCD"
        SqlString &= ",tb1.HCD as tb1_HCD"
        SqlString &= ",tb1.DIV as tb1_DIV"
        SqlString &= ",tb1.KBN as tb1_KBN"
        SqlString &= ",tb1.CHKKEY as tb1_CHKKEY"
        SqlString &= ",tb1.J0001 as tb1_J0001"
        SqlString &= ",tb1.J0011 as tb1_J0011"
        SqlString &= ",tb1.J0012 as tb1_J0012"
        SqlString &= ",tb1.J0013 as tb1_J0013"
        SqlString &= ",tb1.J0015 as tb1_J0015"
        SqlString &= ",tb1.J0016 as tb1_J0016"
        SqlString &= ",tb1.J0017 as tb1_J0017"
        SqlString &= ",tb1.J0018 as tb1_J0018"
        SqlString &= ",tb1.J0019 as tb1_J0019"
        SqlString &= ",tb1.J0021 as tb1_J0021"
        SqlString &= ",tb1.J0022 as tb1_J0022"
        SqlString &= ",tb1.J0023 as tb1_J0023"
        SqlString &= ",tb1.J0025 as tb1_J0025"
        SqlString &= ",tb1.J0026 as tb1_J0026"
        SqlString &= ",tb1.J0027 as tb1_J0027"
        SqlString &= ",tb1.J0028 as tb1_J0028"
        SqlString &= ",tb1.J0029 as tb1_J0029"
        SqlString &= ",tb1.J0031 as tb1_J0031"
        SqlString &= ",tb1.J0032 as tb1_J0032"
        SqlString &= ",tb1.J0033 as tb1_J0033"
        SqlString &= ",tb1.J0035 as tb1_J0035"
        SqlString &= ",tb1.J0036 as tb1_J0036"
        SqlString &= ",tb1.J0037 as tb1_J0037"
        SqlString &= ",tb1.J0038 as tb1_J0038"
        SqlString &= ",tb1.J0039 as tb1_J0039"
        SqlString &= ",tb1.J0041 as tb1_J0041"
        SqlString &= ",tb1.J0042 as tb1_J0042"
        SqlString &= ",tb1.J0043 as tb1_J0043"
        SqlString &= ",tb1.J0045 as tb1_J0045"
        SqlString &= ",tb1.J0046 as tb1_J0046"
        SqlString &= ",tb1.J0047 as tb1_J0047"
        SqlString &= ",tb1.J0048 as tb1_J0048"
        SqlString &= ",tb1.J0049 as tb1_J0049"
        SqlString &= ",tb1.J0051 as tb1_J0051"
        SqlString &= ",tb1.J0052 as tb1_J0052"
        SqlString &= ",tb1.J0053 as tb1_J0053"
        SqlString &= ",tb1.J0055 as tb1_J0055"
        SqlString &= ",tb1.J0056 as tb1_J0056"
        SqlString &= ",tb1.J0057 as tb1_J0057"
        SqlString &= ",tb1.J0058 as tb1_J0058"
        SqlString &= ",tb1.J0059 as tb1_J0059"
        SqlString &= ",tb1.J0061 as tb1_J0061"
        SqlString &= ",tb1.J0062 as tb1_J0062"
        SqlString &= ",tb1.J0063 as tb1_J0063"
        SqlString &= ",tb1.J0071 as tb1_J0071"
        SqlString &= ",tb1.J0072 as tb1_J0072"
        SqlString &= ",tb1.J0073 as tb1_J0073"
        SqlString &= ",tb1.J0075 as tb1_J0075"
        SqlString &= ",tb1.J0076 as tb1_J0076"
        SqlString &= ",tb1.J0078 as tb1_J0078"
        SqlString &= ",tb1.J0079 as tb1_J0079"
        SqlString &= ",tb1.J0081 as tb1_J0081"
        SqlString &= ",tb1.J0082 as tb1_J0082"
        SqlString &= ",tb1.J0083 as tb1_J0083"
        SqlString &= ",tb1.J0085 as tb1_J0085"
        SqlString &= ",tb1.J0086 as tb1_J0086"
        SqlString &= ",tb1.J0088 as tb1_J0088"
        SqlString &= ",tb1.J0089 as tb1_J0089"
        SqlString &= ",tb1.J0091 as tb1_J0091"
        SqlString &= ",tb1.J0092 as tb1_J0092"
        SqlString &= ",tb1.J0093 as tb1_J0093"
        SqlString &= ",tb1.J0095 as tb1_J0095"
        SqlString &= ",tb1.J0096 as tb1_J0096"
        SqlString &= ",tb1.J0098 as tb1_J0098"
        SqlString &= ",tb1.J0099 as tb1_J0099"
        SqlString &= ",tb1.J0101 as tb1_J0101"
        SqlString &= ",tb1.J0102 as tb1_J0102"
        SqlString &= ",tb1.J0103 as tb1_J0103"
        SqlString &= ",tb1.J0105 as tb1_J0105"
        SqlString &= ",tb1.J0106 as tb1_J0106"
        SqlString &= ",tb1.J0108 as tb1_J0108"
        SqlString &= ",tb1.J0109 as tb1_J0109"
        SqlString &= ",tb1.J0111 as tb1_J0111"
        SqlString &= ",tb1.J0112 as tb1_J0112"
        SqlString &= ",tb1.J0113 as tb1_J0113"
        SqlString &= ",tb1.J0115 as tb1_J0115"
        SqlString &= ",tb1.J0116 as tb1_J0116"
        SqlString &= ",tb1.J0118 as tb1_J0118"
        SqlString &= ",tb1.J0119 as tb1_J0119"
        SqlString &= ",tb1.J0121 as tb1_J0121"
        SqlString &= ",tb1.J0122 as tb1_J0122"
        SqlString &= ",tb1.J0123 as tb1_J0123"
        SqlString &= ",tb1.J0131 as tb1_J0131"
        SqlString &= ",tb1.J0132 as tb1_J0132"
        SqlString &= ",tb1.J0133 as tb1_J0133"
        SqlString &= ",tb1.J0135 as tb1_J0135"
        SqlString &= ",tb1.J0136 as tb1_J0136"
        SqlString &= ",tb1.J0137 as tb1_J0137"
        SqlString &= ",tb1.J0138 as tb1_J0138"
        SqlString &= ",tb1.J0139 as tb1_J0139"
        SqlString &= ",tb1.J0141 as tb1_J0141"
        SqlString &= ",tb1.J0142 as tb1_J0142"
        SqlString &= ",tb1.J0143 as tb1_J0143"
        SqlString &= ",tb1.J0145 as tb1_J0145"
        SqlString &= ",tb1.J0146 as tb1_J0146"
        SqlString &= ",tb1.J0147 as tb1_J0147"
        SqlString &= ",tb1.J0148 as tb1_J0148"
        SqlString &= ",tb1.J0149 as tb1_J0149"
        SqlString &= ",tb1.J0151 as tb1_J0151"
        SqlString &= ",tb1.J0152 as tb1_J0152"
        SqlString &= ",tb1.J0161 as tb1_J0161"
        SqlString &= ",tb1.J0162 as tb1_J0162"
        SqlString &= ",tb1.J0163 as tb1_J0163"
        SqlString &= ",tb1.J0165 as tb1_J0165"
        SqlString &= ",tb1.J0166 as tb1_J0166"
        SqlString &= ",tb1.J0167 as tb1_J0167"
        SqlString &= ",tb1.J0168 as tb1_J0168"
        SqlString &= ",tb1.J0169 as tb1_J0169"
        SqlString &= ",tb1.J0171 as tb1_J0171"
        SqlString &= ",tb1.J0172 as tb1_J0172"
        SqlString &= ",tb1.J0173 as tb1_J0173"
        SqlString &= ",tb1.J0175 as tb1_J0175"
        SqlString &= ",tb1.J0176 as tb1_J0176"
        SqlString &= ",tb1.J0177 as tb1_J0177"
        SqlString &= ",tb1.J0178 as tb1_J0178"
        SqlString &= ",tb1.J0179 as tb1_J0179"
        SqlString &= ",tb1.J0181 as tb1_J0181"
        SqlString &= ",tb1.J0182 as tb1_J0182"
        SqlString &= ",tb1.J0191 as tb1_J0191"
        SqlString &= ",tb1.J0192 as tb1_J0192"
        SqlString &= ",tb1.J0193 as tb1_J0193"
        ' The SELECT reads from the same table the loop later updates, so each UPDATE targets a
        ' row this query has already returned.
        SqlString &= " from JISY08K7 as tb1"

        ' NENDO is compared with FiscalYear as a quoted string literal, while TCD and HCD below
        ' are compared as unquoted numeric literals built with ToString.
        SqlString &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        SqlString &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is pasted into the SQL as a literal, so only one branch can hold. With 0, the
        ' test becomes "0 = 0" and only HCD = InsurerNumber passes. With 1, every insurer whose
        ' 保険者マスタ row for the same TCD and HCD has SEL = 1 passes. Any other value makes both
        ' branches false and selects nothing. In SQL, an insurer with no master row gives a NULL
        ' subquery result, which does not equal 1, so that row is left out.
        SqlString &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' The inclusive 300 to 887 range applies in both modes. An InsurerNumber outside it
        ' selects no rows even when gikbn1 is 0.
        SqlString &= "  and  tb1.HCD between 300 and 887"
        ' KBN is fixed at '7415', and that same value, read back as tb1_KBN, keys every
        ' JISY08KF742 lookup below.
        SqlString &= "  and  tb1.KBN = " & "'7415' "

        Try
            ' The reader is read row by row while each row's UPDATE goes through a separate
            ' ExecuteSql call. Whether both can be active at once is decided inside _database.
            dr = _database.ExecuteSql2(SqlString)

            ' When no row matches, the loop is skipped and the method still returns True.
            If dr.HasRows Then
                While (dr.Read())

                    ' tb1_NENDO is the reader value converted to Date and is used only in the 基礎率
                    ' lookup. The JISY08KF742 lookups splice the raw dr("tb1_NENDO") value into
                    ' their criteria instead.
                    Dim tb1_NENDO As Date = dr("tb1_NENDO")
                    Dim tb1_KBN As String = dr("tb1_KBN")

                    ' Each Decimal conversion here is implicit, so a database NULL in any of these
                    ' columns raises an exception for that row. The Catch block then rewraps that
                    ' exception.
                    Dim tb1_J0011 As Decimal = dr("tb1_J0011")
                    Dim tb1_J0012 As Decimal = dr("tb1_J0012")
                    Dim tb1_J0015 As Decimal = dr("tb1_J0015")
                    Dim tb1_J0016 As Decimal = dr("tb1_J0016")
                    Dim tb1_J0017 As Decimal = dr("tb1_J0017")
                    ' Each _F value comes from the JISY08KF742 row with the same NENDO, TCD, HCD
                    ' and KBN as the current row. The suffix maps across: J0028 takes J1508 and
                    ' J0029 takes J1509, and the later pairs follow the same pattern with J25xx,
                    ' J35xx and J45xx. These are declared without a type, so the later sums
                    ' combine them with Decimal values as Object.
                    Dim tb1_J0028_F = Refer2("JISY08KF742", "J1508",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0029_F = Refer2("JISY08KF742", "J1509",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0031 As Decimal = dr("tb1_J0031")
                    Dim tb1_J0032 As Decimal = dr("tb1_J0032")
                    Dim tb1_J0035 As Decimal = dr("tb1_J0035")
                    Dim tb1_J0036 As Decimal = dr("tb1_J0036")
                    Dim tb1_J0037 As Decimal = dr("tb1_J0037")
                    Dim tb1_J0048_F = Refer2("JISY08KF742", "J2508",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0049_F = Refer2("JISY08KF742", "J2509",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0051 As Decimal = dr("tb1_J0051")
                    Dim tb1_J0052 As Decimal = dr("tb1_J0052")
                    Dim tb1_J0055 As Decimal = dr("tb1_J0055")
                    Dim tb1_J0056 As Decimal = dr("tb1_J0056")
                    Dim tb1_J0057 As Decimal = dr("tb1_J0057")
                    Dim tb1_J0071 As Decimal = dr("tb1_J0071")
                    Dim tb1_J0072 As Decimal = dr("tb1_J0072")
                    Dim tb1_J0075 As Decimal = dr("tb1_J0075")
                    Dim tb1_J0076 As Decimal = dr("tb1_J0076")
                    Dim tb1_J0088_F = Refer2("JISY08KF742", "J3508",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0089_F = Refer2("JISY08KF742", "J3509",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0091 As Decimal = dr("tb1_J0091")
                    Dim tb1_J0092 As Decimal = dr("tb1_J0092")
                    Dim tb1_J0095 As Decimal = dr("tb1_J0095")
                    Dim tb1_J0096 As Decimal = dr("tb1_J0096")
                    Dim tb1_J0108_F = Refer2("JISY08KF742", "J4508",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0109_F = Refer2("JISY08KF742", "J4509",
                                             "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0111 As Decimal = dr("tb1_J0111")
                    Dim tb1_J0112 As Decimal = dr("tb1_J0112")
                    Dim tb1_J0115 As Decimal = dr("tb1_J0115")
                    Dim tb1_J0116 As Decimal = dr("tb1_J0116")
                    Dim tb1_J0131 As Decimal = dr("tb1_J0131")
                    Dim tb1_J0132 As Decimal = dr("tb1_J0132")
                    Dim tb1_J0135 As Decimal = dr("tb1_J0135")
                    Dim tb1_J0136 As Decimal = dr("tb1_J0136")
                    Dim tb1_J0141 As Decimal = dr("tb1_J0141")
                    Dim tb1_J0142 As Decimal = dr("tb1_J0142")
                    Dim tb1_J0145 As Decimal = dr("tb1_J0145")
                    Dim tb1_J0146 As Decimal = dr("tb1_J0146")
                    Dim tb1_J0147 As Decimal = dr("tb1_J0147")
                    Dim tb1_J0161 As Decimal = dr("tb1_J0161")
                    Dim tb1_J0162 As Decimal = dr("tb1_J0162")
                    Dim tb1_J0165 As Decimal = dr("tb1_J0165")
                    Dim tb1_J0166 As Decimal = dr("tb1_J0166")
                    Dim tb1_J0171 As Decimal = dr("tb1_J0171")
                    Dim tb1_J0172 As Decimal = dr("tb1_J0172")
                    Dim tb1_J0175 As Decimal = dr("tb1_J0175")
                    Dim tb1_J0176 As Decimal = dr("tb1_J0176")
                    Dim tb1_J0177 As Decimal = dr("tb1_J0177")

                    ' wrate is looked up with 区分コード 13 for the row's year and feeds J0001, J0139
                    ' and J0169. Together with the 30 JISY08KF742 lookups, this makes 31 Refer2
                    ' calls for every row read.
                    Dim wrate = Refer2("基礎率", "率",
                                 "年度 = '" & tb1_NENDO & "' And 区分コード = 13", "")

                    ' Each block follows the same shape: the 8 column is the first figure minus
                    ' the 5 column, and the 9 column is the second figure plus the 7 column. For
                    ' example, J0011 = 500 and J0015 = 120 give J0018 = 380.
                    Dim tb1_J0018 As Decimal = tb1_J0011 - tb1_J0015
                    Dim tb1_J0019 As Decimal = tb1_J0012 + tb1_J0017
                    Dim tb1_J0038 As Decimal = tb1_J0031 - tb1_J0035
                    ' J0039 takes 8/10 of J0038, rounds with ROUND_DOWN to 0 digits, then adds
                    ' J0037 unrounded. For example, J0038 = 1234 gives 987.2 before rounding; the
                    ' rounded figure plus J0037 is stored. J0059 below follows the same rule.
                    Dim tb1_J0039 As Decimal = _common.Round((tb1_J0038 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037
                    Dim tb1_J0058 As Decimal = tb1_J0051 - tb1_J0055
                    Dim tb1_J0059 As Decimal = _common.Round((tb1_J0058 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057
                    ' J0061 and J0062 total this section's five blocks. Two terms of each come
                    ' straight from JISY08KF742 through the _F values rather than from this table.
                    Dim tb1_J0061 As Decimal = tb1_J0018 + tb1_J0028_F + tb1_J0038 + tb1_J0048_F + tb1_J0058
                    Dim tb1_J0062 As Decimal = tb1_J0019 + tb1_J0029_F + tb1_J0039 + tb1_J0049_F + tb1_J0059
                    Dim tb1_J0078 As Decimal = tb1_J0071 - tb1_J0075
                    ' Unlike J0019, the 9 columns of the J007x, J009x and J011x blocks copy the
                    ' second figure alone, with no 7 column added.
                    Dim tb1_J0079 As Decimal = tb1_J0072
                    Dim tb1_J0098 As Decimal = tb1_J0091 - tb1_J0095
                    Dim tb1_J0099 As Decimal = tb1_J0092
                    Dim tb1_J0118 As Decimal = tb1_J0111 - tb1_J0115
                    Dim tb1_J0119 As Decimal = tb1_J0112
                    ' J0121 and J0122 total the second section the same way J0061 and J0062 total
                    ' the first, mixing this row's differences with the J3508, J3509, J4508 and
                    ' J4509 figures.
                    Dim tb1_J0121 As Decimal = tb1_J0078 + tb1_J0088_F + tb1_J0098 + tb1_J0108_F + tb1_J0118
                    Dim tb1_J0122 As Decimal = tb1_J0079 + tb1_J0089_F + tb1_J0099 + tb1_J0109_F + tb1_J0119
                    Dim tb1_J0138 As Decimal = tb1_J0131 - tb1_J0135
                    ' J0139 rounds the 8/10 share and the wrate share separately and then adds
                    ' them. J0169 below rounds the combined factor once, so the two can differ.
                    ' For example, with a base of 3 and a wrate of 0.25, J0139 is 2 + 0 = 2, while
                    ' J0169 is 3.15 rounded down, which is 3.
                    Dim tb1_J0139 As Decimal = _common.Round(tb1_J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(tb1_J0138 * wrate, 0, enmRoundType.ROUND_DOWN)
                    Dim tb1_J0148 As Decimal = tb1_J0141 - tb1_J0145
                    Dim tb1_J0149 As Decimal = tb1_J0142 + tb1_J0147
                    ' J0151 and J0152 add the J013x and J014x blocks only. There are no
                    ' JISY08KF742 terms in this section.
                    Dim tb1_J0151 As Decimal = tb1_J0138 + tb1_J0148
                    Dim tb1_J0152 As Decimal = tb1_J0139 + tb1_J0149
                    Dim tb1_J0168 As Decimal = tb1_J0161 - tb1_J0165
                    ' Here 0.8 and wrate are added before the multiplication, and one ROUND_DOWN
                    ' is applied to the product.
                    Dim tb1_J0169 As Decimal = _common.Round(tb1_J0168 * (0.8 + wrate), 0, enmRoundType.ROUND_DOWN)
                    Dim tb1_J0178 As Decimal = tb1_J0171 - tb1_J0175
                    Dim tb1_J0179 As Decimal = tb1_J0172 + tb1_J0177
                    ' J0181 and J0182 pair the J016x and J017x blocks, mirroring J0151 and J0152.
                    Dim tb1_J0181 As Decimal = tb1_J0168 + tb1_J0178
                    Dim tb1_J0182 As Decimal = tb1_J0169 + tb1_J0179
                    ' The grand totals add the four section totals: J0061, J0121, J0151 and J0181
                    ' for J0191, and the matching second figures for J0192.
                    Dim tb1_J0191 As Decimal = tb1_J0061 + tb1_J0121 + tb1_J0151 + tb1_J0181
                    Dim tb1_J0192 As Decimal = tb1_J0062 + tb1_J0122 + tb1_J0152 + tb1_J0182

                    ' SqlString is reused for the UPDATE. The SELECT text is no longer needed
                    ' because the reader was already opened from it.
                    SqlString = "UPDATE JISY08K7 SET "

                    'J0001
                    SqlString &= " J0001 =  " & CStr(wrate)
                    'J0013,J0018-J0022,J0028,J0029,J0033,J0038-J0049,J0053,J0058-J0063
                    SqlString &= ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    ' Computed Decimal values are turned into SQL text with CStr and spliced in as
                    ' unquoted numeric literals.
                    SqlString &= ",J0018 =  " & CStr(tb1_J0018)
                    SqlString &= ",J0019 =  " & CStr(tb1_J0019)
                    ' J0021 through J0027 are copied straight from JISY08KF742 columns J1501
                    ' through J1506, with J0024 skipped. Each copy is a fresh Refer2 call using
                    ' the same four key criteria.
                    SqlString &= ",J0021 =  " & Refer2("JISY08KF742", "J1501",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0022 =  " & Refer2("JISY08KF742", "J1502",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0023 =  " & Refer2("JISY08KF742", "J1503",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0025 =  " & Refer2("JISY08KF742", "J1504",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0026 =  " & Refer2("JISY08KF742", "J1505",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0027 =  " & Refer2("JISY08KF742", "J1506",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    ' J0028 and J0029 write back the same _F values that went into J0061 and
                    ' J0062, so the stored parts and the stored total agree.
                    SqlString &= ",J0028 =  " & CStr(tb1_J0028_F)
                    SqlString &= ",J0029 =  " & CStr(tb1_J0029_F)
                    ' In Visual Basic, subtraction binds tighter than &, so the four-term
                    ' difference is computed as a number first and only then appended to the text.
                    ' The same holds for every 3 column in this statement. For example, 500 - 100
                    ' - 120 - 30 appends 250.
                    SqlString &= ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    SqlString &= ",J0038 =  " & CStr(tb1_J0038)
                    SqlString &= ",J0039 =  " & CStr(tb1_J0039)
                    ' The J004x columns are copied from J2501 through J2506 in the same way as the
                    ' J002x columns.
                    SqlString &= ",J0041 =  " & Refer2("JISY08KF742", "J2501",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0042 =  " & Refer2("JISY08KF742", "J2502",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0043 =  " & Refer2("JISY08KF742", "J2503",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0045 =  " & Refer2("JISY08KF742", "J2504",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0046 =  " & Refer2("JISY08KF742", "J2505",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0047 =  " & Refer2("JISY08KF742", "J2506",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0048 =  " & CStr(tb1_J0048_F)
                    SqlString &= ",J0049 =  " & CStr(tb1_J0049_F)
                    SqlString &= ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    SqlString &= ",J0058 =  " & CStr(tb1_J0058)
                    SqlString &= ",J0059 =  " & CStr(tb1_J0059)
                    SqlString &= ",J0061 =  " & CStr(tb1_J0061)
                    SqlString &= ",J0062 =  " & CStr(tb1_J0062)
                    ' J0063 is set to zero on every run rather than derived from other values.
                    ' J0123 below is handled the same way.
                    SqlString &= ",J0063 =  " & CStr(0)
                    'J0073,J0078-J0079,J0088,J0089,J0093,J0098-J0109,J0113,J0118-J0123
                    SqlString &= ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    SqlString &= ",J0078 =  " & CStr(tb1_J0078)
                    SqlString &= ",J0079 =  " & CStr(tb1_J0079)
                    ' This section copies only five JISY08KF742 figures per block: J3501 to J3505
                    ' into J0081 to J0086, and J4501 to J4505 into J0101 to J0106.
                    SqlString &= ",J0081 =  " & Refer2("JISY08KF742", "J3501",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0082 =  " & Refer2("JISY08KF742", "J3502",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0083 =  " & Refer2("JISY08KF742", "J3503",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0085 =  " & Refer2("JISY08KF742", "J3504",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0086 =  " & Refer2("JISY08KF742", "J3505",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0088 =  " & CStr(tb1_J0088_F)
                    SqlString &= ",J0089 =  " & CStr(tb1_J0089_F)
                    SqlString &= ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    SqlString &= ",J0098 =  " & CStr(tb1_J0098)
                    SqlString &= ",J0099 =  " & CStr(tb1_J0099)
                    SqlString &= ",J0101 =  " & Refer2("JISY08KF742", "J4501",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0102 =  " & Refer2("JISY08KF742", "J4502",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0103 =  " & Refer2("JISY08KF742", "J4503",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0105 =  " & Refer2("JISY08KF742", "J4504",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0106 =  " & Refer2("JISY08KF742", "J4505",
                                      "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    SqlString &= ",J0108 =  " & CStr(tb1_J0108_F)
                    SqlString &= ",J0109 =  " & CStr(tb1_J0109_F)
                    SqlString &= ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    ' J0118 and J0119 complete the third block of this section before the section
                    ' totals are written.
                    SqlString &= ",J0118 =  " & CStr(tb1_J0118)
                    SqlString &= ",J0119 =  " & CStr(tb1_J0119)
                    SqlString &= ",J0121 =  " & CStr(tb1_J0121)
                    SqlString &= ",J0122 =  " & CStr(tb1_J0122)
                    SqlString &= ",J0123 =  " & CStr(0)
                    'J0133,J0138-J0139,J0143,J0148-J0149,J0151,J0152
                    SqlString &= ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    SqlString &= ",J0138 =  " & CStr(tb1_J0138)
                    SqlString &= ",J0139 =  " & CStr(tb1_J0139)
                    SqlString &= ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    SqlString &= ",J0148 =  " & CStr(tb1_J0148)
                    SqlString &= ",J0149 =  " & CStr(tb1_J0149)
                    SqlString &= ",J0151 =  " & CStr(tb1_J0151)
                    SqlString &= ",J0152 =  " & CStr(tb1_J0152)
                    'J0163,J0168-J0169,J0173,J0178-J0179,J0181,J0182
                    SqlString &= ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    SqlString &= ",J0168 =  " & CStr(tb1_J0168)
                    SqlString &= ",J0169 =  " & CStr(tb1_J0169)
                    SqlString &= ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    SqlString &= ",J0178 =  " & CStr(tb1_J0178)
                    SqlString &= ",J0179 =  " & CStr(tb1_J0179)
                    SqlString &= ",J0181 =  " & CStr(tb1_J0181)
                    SqlString &= ",J0182 =  " & CStr(tb1_J0182)
                    'J0191,J0192,J0193
                    SqlString &= ",J0191 =  " & CStr(tb1_J0191)
                    SqlString &= ",J0192 =  " & CStr(tb1_J0192)
                    ' J0193 is J0192 divided by J0191, rounded to 8 decimals with ROUND_OFF. A
                    ' zero J0191 stores 0 instead of dividing by zero. For example, 904 / 1005 =
                    ' 0.8995024875…, which becomes 0.89950249.
                    SqlString &= ",J0193 =  " & CStr(If(tb1_J0191 = 0, 0, _common.Round(tb1_J0192 / tb1_J0191, 8, enmRoundType.ROUND_OFF)))

                    ' PKSEQ limits each UPDATE to the row just read, so the statement changes
                    ' exactly that one source row.
                    SqlString &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE is sent on its own. If a later row throws, the statements
                    ' for the rows before it have already been sent.
                    _database.ExecuteSql(SqlString)

                End While
            End If

            ' True is set only after every selected row has had its UPDATE sent without an
            ' exception.
            J070415更 = True

        Catch ex As Exception
            ' The new message starts with the method name, and the original exception is kept as
            ' InnerException for callers.
            Throw New Exception("J070415更 " + ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure. It stays open until every row's
            ' UPDATE has run.
            If dr IsNot Nothing Then dr.Dispose()
        End Try


    End Function

End Class
