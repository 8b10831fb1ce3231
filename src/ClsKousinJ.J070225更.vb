' Recomputes the derived columns of JISY08K7 rows with KBN '7225' for the current FiscalYear and
' PrefectureNumber, and writes them back one row at a time. J070225更 selects the rows first. For
' each row it reads the stored inputs, pulls companion figures from the JISY08KF722 row with the
' same NENDO, TCD, HCD and KBN, and reads a rate from 基礎率. It then works out a net and an adjusted
' amount per block, sums them into subtotals and grand totals, and issues an UPDATE keyed on
' PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber, _database, _common and Refer2 come from the
' rest of the partial class and must be ready before the call. Option Strict Off is relied on,
' because reader values and Refer2 results are converted implicitly and concatenated into SQL.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every selected row has been updated, including when the query matches no
    ''' rows. Any failure is rethrown rather than returned, so False never reaches the caller.
    ''' gikbn1 picks the insurer scope: 0 means only the insurer in InsurerNumber, and 1 means every
    ''' insurer flagged with SEL = 1 in 保険者マスタ.
    ''' </summary>
    Public Function J070225更(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can dispose it even when ExecuteSql2
        ' or a later step throws.
        Dim objReader As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sql As String = ""
        ' Many selected columns are never read in the loop. Each value that is used is fetched by
        ' its tb1_ alias, so renaming an alias here needs the matching change in the loop below.
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.KBN as tb1_KBN"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0012 as tb1_J0012"
        sql &= ",tb1.J0013 as tb1_J0013"
        sql &= ",tb1.J0015 as tb1_J0015"
        sql &= ",tb1.J0016 as tb1_J0016"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0018 as tb1_J0018"
        sql &= ",tb1.J0019 as tb1_J0019"
        sql &= ",tb1.J0021 as tb1_J0021"
        sql &= ",tb1.J0022 as tb1_J0022"
        sql &= ",tb1.J0023 as tb1_J0023"
        sql &= ",tb1.J0025 as tb1_J0025"
        sql &= ",tb1.J0026 as tb1_J0026"
        sql &= ",tb1.J0027 as tb1_J0027"
        sql &= ",tb1.J0028 as tb1_J0028"
        sql &= ",tb1.J0029 as tb1_J0029"
        sql &= ",tb1.J0031 as tb1_J0031"
        sql &= ",tb1.J0032 as tb1_J0032"
        sql &= ",tb1.J0033 as tb1_J0033"
        sql &= ",tb1.J0035 as tb1_J0035"
        sql &= ",tb1.J0036 as tb1_J0036"
        sql &= ",tb1.J0037 as tb1_J0037"
        sql &= ",tb1.J0038 as tb1_J0038"
        sql &= ",tb1.J0039 as tb1_J0039"
        sql &= ",tb1.J0041 as tb1_J0041"
        sql &= ",tb1.J0042 as tb1_J0042"
        sql &= ",tb1.J0043 as tb1_J0043"
        sql &= ",tb1.J0045 as tb1_J0045"
        sql &= ",tb1.J0046 as tb1_J0046"
        sql &= ",tb1.J0047 as tb1_J0047"
        sql &= ",tb1.J0048 as tb1_J0048"
        sql &= ",tb1.J0049 as tb1_J0049"
        sql &= ",tb1.J0051 as tb1_J0051"
        sql &= ",tb1.J0052 as tb1_J0052"
        sql &= ",tb1.J0053 as tb1_J0053"
        sql &= ",tb1.J0055 as tb1_J0055"
        sql &= ",tb1.J0056 as tb1_J0056"
        sql &= ",tb1.J0057 as tb1_J0057"
        sql &= ",tb1.J0058 as tb1_J0058"
        sql &= ",tb1.J0059 as tb1_J0059"
        sql &= ",tb1.J0061 as tb1_J0061"
        sql &= ",tb1.J0062 as tb1_J0062"
        sql &= ",tb1.J0063 as tb1_J0063"
        sql &= ",tb1.J0071 as tb1_J0071"
        sql &= ",tb1.J0072 as tb1_J0072"
        sql &= ",tb1.J0073 as tb1_J0073"
        sql &= ",tb1.J0075 as tb1_J0075"
        sql &= ",tb1.J0076 as tb1_J0076"
        sql &= ",tb1.J0078 as tb1_J0078"
        sql &= ",tb1.J0079 as tb1_J0079"
        sql &= ",tb1.J0081 as tb1_J0081"
        sql &= ",tb1.J0082 as tb1_J0082"
        sql &= ",tb1.J0083 as tb1_J0083"
        sql &= ",tb1.J0085 as tb1_J0085"
        sql &= ",tb1.J0086 as tb1_J0086"
        sql &= ",tb1.J0088 as tb1_J0088"
        sql &= ",tb1.J0089 as tb1_J0089"
        sql &= ",tb1.J0091 as tb1_J0091"
        sql &= ",tb1.J0092 as tb1_J0092"
        sql &= ",tb1.J0093 as tb1_J0093"
        sql &= ",tb1.J0095 as tb1_J0095"
        sql &= ",tb1.J0096 as tb1_J0096"
        sql &= ",tb1.J0098 as tb1_J0098"
        sql &= ",tb1.J0099 as tb1_J0099"
        sql &= ",tb1.J0101 as tb1_J0101"
        sql &= ",tb1.J0102 as tb1_J0102"
        sql &= ",tb1.J0103 as tb1_J0103"
        sql &= ",tb1.J0105 as tb1_J0105"
        sql &= ",tb1.J0106 as tb1_J0106"
        sql &= ",tb1.J0108 as tb1_J0108"
        sql &= ",tb1.J0109 as tb1_J0109"
        sql &= ",tb1.J0111 as tb1_J0111"
        sql &= ",tb1.J0112 as tb1_J0112"
        sql &= ",tb1.J0113 as tb1_J0113"
        sql &= ",tb1.J0115 as tb1_J0115"
        sql &= ",tb1.J0116 as tb1_J0116"
        sql &= ",tb1.J0118 as tb1_J0118"
        sql &= ",tb1.J0119 as tb1_J0119"
        sql &= ",tb1.J0121 as tb1_J0121"
        sql &= ",tb1.J0122 as tb1_J0122"
        sql &= ",tb1.J0123 as tb1_J0123"
        sql &= ",tb1.J0131 as tb1_J0131"
        sql &= ",tb1.J0132 as tb1_J0132"
        sql &= ",tb1.J0133 as tb1_J0133"
        sql &= ",tb1.J0135 as tb1_J0135"
        sql &= ",tb1.J0136 as tb1_J0136"
        sql &= ",tb1.J0137 as tb1_J0137"
        sql &= ",tb1.J0138 as tb1_J0138"
        sql &= ",tb1.J0139 as tb1_J0139"
        sql &= ",tb1.J0141 as tb1_J0141"
        sql &= ",tb1.J0142 as tb1_J0142"
        sql &= ",tb1.J0143 as tb1_J0143"
        sql &= ",tb1.J0145 as tb1_J0145"
        sql &= ",tb1.J0146 as tb1_J0146"
        sql &= ",tb1.J0147 as tb1_J0147"
        sql &= ",tb1.J0148 as tb1_J0148"
        sql &= ",tb1.J0149 as tb1_J0149"
        sql &= ",tb1.J0151 as tb1_J0151"
        sql &= ",tb1.J0152 as tb1_J0152"
        sql &= ",tb1.J0161 as tb1_J0161"
        sql &= ",tb1.J0162 as tb1_J0162"
        sql &= ",tb1.J0163 as tb1_J0163"
        sql &= ",tb1.J0165 as tb1_J0165"
        sql &= ",tb1.J0166 as tb1_J0166"
        sql &= ",tb1.J0167 as tb1_J0167"
        sql &= ",tb1.J0168 as tb1_J0168"
        sql &= ",tb1.J0169 as tb1_J0169"
        sql &= ",tb1.J0171 as tb1_J0171"
        sql &= ",tb1.J0172 as tb1_J0172"
        sql &= ",tb1.J0173 as tb1_J0173"
        sql &= ",tb1.J0175 as tb1_J0175"
        sql &= ",tb1.J0176 as tb1_J0176"
        sql &= ",tb1.J0177 as tb1_J0177"
        sql &= ",tb1.J0178 as tb1_J0178"
        sql &= ",tb1.J0179 as tb1_J0179"
        sql &= ",tb1.J0181 as tb1_J0181"
        sql &= ",tb1.J0182 as tb1_J0182"
        sql &= ",tb1.J0191 as tb1_J0191"
        sql &= ",tb1.J0192 as tb1_J0192"
        sql &= ",tb1.J0193 as tb1_J0193"
        sql &= " from JISY08K7 as tb1"
        ' FiscalYear is quoted as text, while TCD and HCD are compared as bare numbers. When
        ' gikbn1 is 0, only the row with HCD = InsurerNumber qualifies. When gikbn1 is 1, a row
        ' qualifies if its insurer's 保険者マスタ entry for the same TCD and HCD has SEL = 1. Any other
        ' gikbn1 matches nothing, because each branch requires 0 or 1. Only HCD 300 to 887 and KBN
        ' '7225' are ever touched.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
        & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() _
        & "  and   " & gikbn1.ToString() _
        & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" _
        & "  and  tb1.HCD between 300 and 887 " _
        & " and  tb1.KBN = '7225' "
        ' No transaction is started here. Each row's UPDATE is sent on its own, so rows updated
        ' before a failure are not rolled back by this method.
        Try
            ' Holds the UPDATE text for the current row and is rebuilt from scratch on every pass.
            Dim x As String
            objReader = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports success.
            If objReader.HasRows = True Then
                While objReader.Read
                    ' NENDO is converted to Date only for the 基礎率 lookup, where it is turned back
                    ' into text. The JISY08KF722 lookups embed the raw reader value instead, so
                    ' the two filters write the year in different forms.
                    Dim tb1_NENDO As Date = CDate(objReader("tb1_NENDO"))
                    Dim tb1_KBN As String = CStr(objReader("tb1_KBN"))
                    ' CDec throws on DBNull, so every column read this way must be non-null, or
                    ' the whole run aborts through the Catch.
                    Dim tb1_J0011 As Decimal = CDec(objReader("tb1_J0011"))
                    Dim tb1_J0012 As Decimal = CDec(objReader("tb1_J0012"))
                    Dim tb1_J0015 As Decimal = CDec(objReader("tb1_J0015"))
                    Dim tb1_J0016 As Decimal = CDec(objReader("tb1_J0016"))
                    Dim tb1_J0017 As Decimal = CDec(objReader("tb1_J0017"))
                    ' This pair and the J25xx, J35xx and J45xx pairs below each come from their
                    ' own Refer2 query with the same NENDO, TCD, HCD and KBN filter. They feed
                    ' both the stored columns (J0028/J0029 and so on) and the block totals.
                    Dim J1508 As Decimal = Refer2("JISY08KF722", "J1508" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    Dim J1509 As Decimal = Refer2("JISY08KF722", "J1509" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' Inputs of the J0031 block: the gross (J0031), an amount subtracted only in
                    ' J0033 (J0032), a deduction (J0035), a second deduction (J0036) and an
                    ' addition (J0037) that enters the 9/10 figure.
                    Dim tb1_J0031 As Decimal = CDec(objReader("tb1_J0031"))
                    Dim tb1_J0032 As Decimal = CDec(objReader("tb1_J0032"))
                    Dim tb1_J0035 As Decimal = CDec(objReader("tb1_J0035"))
                    Dim tb1_J0036 As Decimal = CDec(objReader("tb1_J0036"))
                    Dim tb1_J0037 As Decimal = CDec(objReader("tb1_J0037"))
                    ' Companion figures that feed J2211/J2212 and are stored again as J0048/J0049.
                    Dim J2508 As Decimal = Refer2("JISY08KF722", "J2508" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    Dim J2509 As Decimal = Refer2("JISY08KF722", "J2509" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' The J0051 block has the same shape as the J0031 block and is handled by the
                    ' same formulas.
                    Dim tb1_J0051 As Decimal = CDec(objReader("tb1_J0051"))
                    Dim tb1_J0052 As Decimal = CDec(objReader("tb1_J0052"))
                    Dim tb1_J0055 As Decimal = CDec(objReader("tb1_J0055"))
                    Dim tb1_J0056 As Decimal = CDec(objReader("tb1_J0056"))
                    Dim tb1_J0057 As Decimal = CDec(objReader("tb1_J0057"))
                    ' The J0071 block reads only columns 1, 2, 5 and 6. Its adjusted figure is
                    ' J0072 unchanged, with no 9/10 reduction and no added column.
                    Dim tb1_J0071 As Decimal = CDec(objReader("tb1_J0071"))
                    Dim tb1_J0072 As Decimal = CDec(objReader("tb1_J0072"))
                    Dim tb1_J0075 As Decimal = CDec(objReader("tb1_J0075"))
                    Dim tb1_J0076 As Decimal = CDec(objReader("tb1_J0076"))
                    ' These feed J2813/J2814 between the J0071 and J0091 blocks and are stored as
                    ' J0088/J0089.
                    Dim J3508 As Decimal = Refer2("JISY08KF722", "J3508" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    Dim J3509 As Decimal = Refer2("JISY08KF722", "J3509" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' The J0091 block has the same shape as the J0071 block.
                    Dim tb1_J0091 As Decimal = CDec(objReader("tb1_J0091"))
                    Dim tb1_J0092 As Decimal = CDec(objReader("tb1_J0092"))
                    Dim tb1_J0095 As Decimal = CDec(objReader("tb1_J0095"))
                    Dim tb1_J0096 As Decimal = CDec(objReader("tb1_J0096"))
                    Dim J4508 As Decimal = Refer2("JISY08KF722", "J4508" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    Dim J4509 As Decimal = Refer2("JISY08KF722", "J4509" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' The J0111 block has the same shape as the J0071 block.
                    Dim tb1_J0111 As Decimal = CDec(objReader("tb1_J0111"))
                    Dim tb1_J0112 As Decimal = CDec(objReader("tb1_J0112"))
                    Dim tb1_J0115 As Decimal = CDec(objReader("tb1_J0115"))
                    Dim tb1_J0116 As Decimal = CDec(objReader("tb1_J0116"))
                    ' The J0131 block applies the 9/10 factor plus the rate J1706 to its net.
                    Dim tb1_J0131 As Decimal = CDec(objReader("tb1_J0131"))
                    Dim tb1_J0132 As Decimal = CDec(objReader("tb1_J0132"))
                    Dim tb1_J0135 As Decimal = CDec(objReader("tb1_J0135"))
                    Dim tb1_J0136 As Decimal = CDec(objReader("tb1_J0136"))
                    ' The J0141 block adds J0147 to J0142 as its adjusted figure, with no rate or
                    ' reduction.
                    Dim tb1_J0141 As Decimal = CDec(objReader("tb1_J0141"))
                    Dim tb1_J0142 As Decimal = CDec(objReader("tb1_J0142"))
                    Dim tb1_J0145 As Decimal = CDec(objReader("tb1_J0145"))
                    Dim tb1_J0146 As Decimal = CDec(objReader("tb1_J0146"))
                    Dim tb1_J0147 As Decimal = CDec(objReader("tb1_J0147"))
                    ' The J0161 block applies 0.9 + J1706 in a single multiplication.
                    Dim tb1_J0161 As Decimal = CDec(objReader("tb1_J0161"))
                    Dim tb1_J0162 As Decimal = CDec(objReader("tb1_J0162"))
                    Dim tb1_J0165 As Decimal = CDec(objReader("tb1_J0165"))
                    Dim tb1_J0166 As Decimal = CDec(objReader("tb1_J0166"))
                    ' The J0171 block has the same shape as the J0141 block.
                    Dim tb1_J0171 As Decimal = CDec(objReader("tb1_J0171"))
                    Dim tb1_J0172 As Decimal = CDec(objReader("tb1_J0172"))
                    Dim tb1_J0175 As Decimal = CDec(objReader("tb1_J0175"))
                    Dim tb1_J0176 As Decimal = CDec(objReader("tb1_J0176"))
                    Dim tb1_J0177 As Decimal = CDec(objReader("tb1_J0177"))
                    ' The rate row for this year with 区分コード 13. It is stored in J0001 and added to
                    ' the 9/10 factor in the J0131 and J0161 blocks. The year text comes from
                    ' converting a Date, so it follows the current culture's date format.
                    Dim J1706 As Decimal = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", "")
                    ' Net of the first block, written to J0018. Example: J0011 = 5,000 and J0015 =
                    ' 200 give 4,800.
                    Dim x3 As Decimal = tb1_J0011 - tb1_J0015
                    ' Adjusted figure of the first block, written to J0019. Example: J0012 = 3,000
                    ' and J0017 = 100 give 3,100.
                    Dim x4 As Decimal = tb1_J0012 + tb1_J0017
                    ' Net of the J0031 block, written to J0038 and summed into J2211.
                    Dim wJ0035 As Decimal = tb1_J0031 - tb1_J0035
                    ' Nine tenths of the net, passed through _common.Round(…, 0, enmRoundType.ROUND_DOWN), plus J0037.
                    ' Example: a net of 1,234 gives 1,110.6 before rounding, and with J0037 = 50
                    ' the stored value is that rounded figure plus 50. wJ0035 is written to J0038
                    ' and wJ0038 to J0039, so the local names do not match their target columns.
                    Dim wJ0038 As Decimal = _common.Round((wJ0035 * 9) / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037
                    ' Net of the J0051 block, computed the same way as wJ0035 and written to
                    ' J0058.
                    Dim wJ0058 As Decimal = tb1_J0051 - tb1_J0055
                    ' Same 9/10 rule as wJ0038, using J0057 as the addition, and written to J0059.
                    Dim wJ0059 As Decimal = _common.Round((wJ0058 * 9) / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057
                    ' Base subtotal of the first group: three table nets interleaved with two
                    ' JISY08KF722 figures. Example: 4,800 + 100 + 1,234 + 50 + 1,000 = 7,184. It
                    ' is stored as J0061 and enters J1011.
                    Dim J2211 As Decimal = x3 + J1508 + wJ0035 + J2508 + wJ0058
                    ' Adjusted counterpart of J2211, built from the matching adjusted figures in
                    ' the same order. It is stored as J0062 and enters J1012.
                    Dim J2212 As Decimal = x4 + J1509 + wJ0038 + J2509 + wJ0059
                    ' Net and adjusted figure of the J0071 block, stored as J0078/J0079.
                    Dim J2411 As Decimal = tb1_J0071 - tb1_J0075
                    Dim J2412 As Decimal = tb1_J0072
                    ' Net and adjusted figure of the J0091 block, stored as J0098/J0099.
                    Dim J2511 As Decimal = tb1_J0091 - tb1_J0095
                    Dim J2512 As Decimal = tb1_J0092
                    ' Net and adjusted figure of the J0111 block, stored as J0118/J0119.
                    Dim J2613 As Decimal = tb1_J0111 - tb1_J0115
                    Dim J2614 As Decimal = tb1_J0112
                    ' Second-group subtotals: three table figures interleaved with the J3508/J4508
                    ' and J3509/J4509 companions. They are stored as J0121/J0122.
                    Dim J2813 As Decimal = J2411 + J3508 + J2511 + J4508 + J2613
                    Dim J2814 As Decimal = J2412 + J3509 + J2512 + J4509 + J2614
                    ' Net of the J0131 block, written to J0138.
                    Dim wJ0135 As Decimal = tb1_J0131 - tb1_J0135
                    ' Two separate roundings are summed, and J0137 is not added. Example: net
                    ' 1,000 with J1706 = 0.05 gives 900 + 50 = 950, stored as J0139.
                    Dim wJ0138 As Decimal = _common.Round((wJ0135 * 9) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(wJ0135 * J1706, 0, enmRoundType.ROUND_DOWN)
                    ' Net and adjusted figure of the J0141 block, stored as J0148/J0149.
                    Dim wJ0143 As Decimal = tb1_J0141 - tb1_J0145
                    Dim wJ0148 As Decimal = tb1_J0142 + tb1_J0147
                    ' Third-group subtotals, stored as J0151/J0152.
                    Dim J3711 As Decimal = wJ0135 + wJ0143
                    Dim J3712 As Decimal = wJ0138 + wJ0148
                    ' Net of the J0161 block, written to J0168.
                    Dim wJ0165 As Decimal = tb1_J0161 - tb1_J0165
                    ' Unlike J0139, the factors are combined before a single rounding. The literal
                    ' 0.9 is a Double, so the product is computed in Double before rounding.
                    ' Example: net 1,000 with J1706 = 0.05 gives 950 before rounding.
                    Dim wJ0168 As Decimal = _common.Round(wJ0165 * (0.9 + J1706), 0, enmRoundType.ROUND_DOWN)
                    ' Net and adjusted figure of the J0171 block, stored as J0178/J0179.
                    Dim wJ0173 As Decimal = tb1_J0171 - tb1_J0175
                    Dim wJ0178 As Decimal = tb1_J0172 + tb1_J0177
                    ' Fourth-group subtotals, stored as J0181/J0182.
                    Dim J3713 As Decimal = wJ0165 + wJ0173
                    Dim J3714 As Decimal = wJ0168 + wJ0178
                    ' Grand totals over the four group subtotals, stored as J0191/J0192. J0193 is
                    ' their ratio.
                    Dim J1011 As Decimal = J2211 + J2813 + J3711 + J3713
                    Dim J1012 As Decimal = J2212 + J2814 + J3712 + J3714
                    ' Every derived column is rewritten on each run, so repeated runs give the
                    ' same result from the same inputs.
                    x = "UPDATE JISY08K7 SET "
                    x &= " J0001 =  " & J1706
                    ' & binds more loosely than -, so the whole subtraction is evaluated before
                    ' being concatenated. Example: 5,000 - 3,000 - 200 - 150 gives 1,650.
                    x &= ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    x &= ",J0018 =  " & x3
                    x &= ",J0019 =  " & x4
                    ' J0021 through J0027 are copied straight from J1501 through J1506 of
                    ' JISY08KF722. Each Refer2 result is concatenated as returned.
                    x &= ",J0021 =  " & Refer2("JISY08KF722", "J1501" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0022 =  " & Refer2("JISY08KF722", "J1502" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0023 =  " & Refer2("JISY08KF722", "J1503" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0025 =  " & Refer2("JISY08KF722", "J1504" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0026 =  " & Refer2("JISY08KF722", "J1505" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0027 =  " & Refer2("JISY08KF722", "J1506" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' Stored from the same variables summed into J2211/J2212, so the columns and
                    ' the subtotal stay consistent.
                    x &= ",J0028 =  " & J1508
                    x &= ",J0029 =  " & J1509
                    ' Same four-term difference as J0013, applied to the J0031 block.
                    x &= ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    x &= ",J0038 =  " & wJ0035
                    x &= ",J0039 =  " & wJ0038
                    ' J0041 through J0047 are copied from J2501 through J2506 of the companion
                    ' row.
                    x &= ",J0041 =  " & Refer2("JISY08KF722", "J2501" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0042 =  " & Refer2("JISY08KF722", "J2502" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0043 =  " & Refer2("JISY08KF722", "J2503" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0045 =  " & Refer2("JISY08KF722", "J2504" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0046 =  " & Refer2("JISY08KF722", "J2505" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0047 =  " & Refer2("JISY08KF722", "J2506" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' Stored from the same variables that entered J2211/J2212.
                    x &= ",J0048 =  " & J2508
                    x &= ",J0049 =  " & J2509
                    ' Four-term difference for the J0051 block.
                    x &= ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    x &= ",J0058 =  " & wJ0058
                    x &= ",J0059 =  " & wJ0059
                    ' First-group subtotals.
                    x &= ",J0061 =  " & J2211
                    x &= ",J0062 =  " & J2212
                    ' J0063 is reset to 0 on every run, as J0123 is further down.
                    x &= ",J0063 =  " & 0
                    ' Four-term difference for the J0071 block.
                    x &= ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    x &= ",J0078 =  " & J2411
                    x &= ",J0079 =  " & J2412
                    ' J0081 through J0086 are copied from J3501 through J3505 of the companion
                    ' row.
                    x &= ",J0081 =  " & Refer2("JISY08KF722", "J3501" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0082 =  " & Refer2("JISY08KF722", "J3502" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0083 =  " & Refer2("JISY08KF722", "J3503" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0085 =  " & Refer2("JISY08KF722", "J3504" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0086 =  " & Refer2("JISY08KF722", "J3505" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' The same values that entered J2813/J2814.
                    x &= ",J0088 =  " & J3508
                    x &= ",J0089 =  " & J3509
                    ' Four-term difference for the J0091 block.
                    x &= ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    x &= ",J0098 =  " & J2511
                    x &= ",J0099 =  " & J2512
                    ' J0101 through J0106 are copied from J4501 through J4505 of the companion
                    ' row.
                    x &= ",J0101 =  " & Refer2("JISY08KF722", "J4501" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0102 =  " & Refer2("JISY08KF722", "J4502" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0103 =  " & Refer2("JISY08KF722", "J4503" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0105 =  " & Refer2("JISY08KF722", "J4504" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    x &= ",J0106 =  " & Refer2("JISY08KF722", "J4505" _
                                                      , "NENDO = '" & objReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objReader("tb1_TCD") & " And " & "HCD" & " = " & objReader("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'" _
                                                      , "")
                    ' The same values that entered J2813/J2814.
                    x &= ",J0108 =  " & J4508
                    x &= ",J0109 =  " & J4509
                    ' Four-term difference for the J0111 block.
                    x &= ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    x &= ",J0118 =  " & J2613
                    x &= ",J0119 =  " & J2614
                    ' Second-group subtotals.
                    x &= ",J0121 =  " & J2813
                    x &= ",J0122 =  " & J2814
                    x &= ",J0123 =  " & 0
                    ' Four-term difference for the J0131 block, followed by its net and
                    ' rate-adjusted figure.
                    x &= ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    x &= ",J0138 =  " & wJ0135
                    x &= ",J0139 =  " & wJ0138
                    ' Four-term difference for the J0141 block, followed by its net and adjusted
                    ' figure.
                    x &= ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    x &= ",J0148 =  " & wJ0143
                    x &= ",J0149 =  " & wJ0148
                    ' Third-group subtotals.
                    x &= ",J0151 =  " & J3711
                    x &= ",J0152 =  " & J3712
                    ' Four-term difference for the J0161 block, followed by its net and
                    ' single-rounded figure.
                    x &= ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    x &= ",J0168 =  " & wJ0165
                    x &= ",J0169 =  " & wJ0168
                    ' Four-term difference for the J0171 block, followed by its net and adjusted
                    ' figure.
                    x &= ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    x &= ",J0178 =  " & wJ0173
                    x &= ",J0179 =  " & wJ0178
                    ' Fourth-group subtotals.
                    x &= ",J0181 =  " & J3713
                    x &= ",J0182 =  " & J3714
                    ' Grand totals, which J0193 divides.
                    x &= ",J0191 =  " & J1011
                    x &= ",J0192 =  " & J1012
                    ' Ratio of the adjusted grand total to the base grand total, passed through
                    ' _common.Round(…, 8, enmRoundType.ROUND_OFF). A zero J1011 stores 0 instead of dividing, because
                    ' Decimal division by zero throws. Example: 900 / 1,000 is stored as 0.9.
                    x &= ",J0193 =  " & If(J1011 = 0, 0, _common.Round(J1012 / J1011, 8, enmRoundType.ROUND_OFF))
                    ' Keyed on the primary key of the row just read, so each statement updates
                    ' exactly that row. += on strings concatenates the same way as &=.
                    x += " where PKSEQ = " & objReader("tb1_PKSEQ") & ";"
                    ' Sent while the select reader is still open, one statement per row.
                    Call _database.ExecuteSql(x)
                End While
            End If
            ' Reached only after the loop has finished without an exception.
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException. Callers
            ' learn of a failure only through this exception.
            Throw New Exception("J070225更 " & ex.Message, ex)
        Finally
            ' Runs on both the success path and the failure path, so the reader is always
            ' released.
            If objReader IsNot Nothing Then
                objReader.Dispose()
            End If
        End Try
        Return rtn
    End Function

End Class
