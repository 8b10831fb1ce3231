' Recomputes the derived figures of each JISY08K7 row that matches the current fiscal year and
' prefecture, has KBN '7115' and an HCD from 300 to 887, and writes them back one row at a time.
' For each row read, raw columns are converted to Decimal, and matching figures are fetched
' through Refer2 from JISY08KF712 and a rate from 基礎率. Each block's pair of values is then either
' derived or kept as stored, depending on that row's input flag, before subtotals and grand totals
' are summed and one UPDATE keyed on PKSEQ is built and run. Which rows qualify depends on the
' class state FiscalYear, PrefectureNumber and InsurerNumber, which must be set before the call,
' and on gikbn1. Any failure is rethrown with the method name prefixed, and the reader is disposed
' either way.
Option Explicit On

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the scope. With 0, the query is limited to the one insurer in InsurerNumber.
    ''' With 1, it takes every insurer whose 保険者マスタ row has SEL = 1. Any other value matches no row,
    ''' so nothing is updated and True is still returned. Because the Catch rethrows, a caller sees
    ''' either True or an exception, never False.
    ''' </summary>
    Public Function J070115更(ByVal gikbn1 As Integer) As Boolean
        ' Declared before the Try and set to Nothing so that the Finally block can test and
        ' dispose it, even when the query itself fails before a reader exists.
        Dim R_Reader As System.Data.Odbc.OdbcDataReader = Nothing
        ' Set to True only after every selected row has been updated.
        Dim bln As Boolean = False

        ' The same variable first holds the SELECT and is later reused for each row's UPDATE text.
        Dim Sql As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only through these
        ' alias names, so renaming an alias here means changing the matching R_Reader lookups
        ' below. Several columns selected here, such as J0013 or J0021, are never read back,
        ' because the UPDATE overwrites them.
        Sql = "select "
        Sql += " tb1.PKSEQ as tb1_PKSEQ"
        Sql += ",tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.TUKI as tb1_TUKI"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.DIV as tb1_DIV"
        Sql += ",tb1.KBN as tb1_KBN"
        Sql += ",tb1.CHKKEY as tb1_CHKKEY"
        Sql += ",tb1.J0001 as tb1_J0001"
        Sql += ",tb1.J0011 as tb1_J0011"
        Sql += ",tb1.J0012 as tb1_J0012"
        Sql += ",tb1.J0013 as tb1_J0013"
        Sql += ",tb1.J0014 as tb1_J0014"
        Sql += ",tb1.J0015 as tb1_J0015"
        Sql += ",tb1.J0016 as tb1_J0016"
        Sql += ",tb1.J0017 as tb1_J0017"
        Sql += ",tb1.J0018 as tb1_J0018"
        Sql += ",tb1.J0019 as tb1_J0019"
        Sql += ",tb1.J0021 as tb1_J0021"
        Sql += ",tb1.J0022 as tb1_J0022"
        Sql += ",tb1.J0023 as tb1_J0023"
        Sql += ",tb1.J0024 as tb1_J0024"
        Sql += ",tb1.J0025 as tb1_J0025"
        Sql += ",tb1.J0026 as tb1_J0026"
        Sql += ",tb1.J0027 as tb1_J0027"
        Sql += ",tb1.J0028 as tb1_J0028"
        Sql += ",tb1.J0029 as tb1_J0029"
        Sql += ",tb1.J0031 as tb1_J0031"
        Sql += ",tb1.J0032 as tb1_J0032"
        Sql += ",tb1.J0033 as tb1_J0033"
        Sql += ",tb1.J0034 as tb1_J0034"
        Sql += ",tb1.J0035 as tb1_J0035"
        Sql += ",tb1.J0036 as tb1_J0036"
        Sql += ",tb1.J0037 as tb1_J0037"
        Sql += ",tb1.J0038 as tb1_J0038"
        Sql += ",tb1.J0039 as tb1_J0039"
        Sql += ",tb1.J0041 as tb1_J0041"
        Sql += ",tb1.J0042 as tb1_J0042"
        Sql += ",tb1.J0043 as tb1_J0043"
        Sql += ",tb1.J0044 as tb1_J0044"
        Sql += ",tb1.J0045 as tb1_J0045"
        Sql += ",tb1.J0046 as tb1_J0046"
        Sql += ",tb1.J0047 as tb1_J0047"
        Sql += ",tb1.J0048 as tb1_J0048"
        Sql += ",tb1.J0049 as tb1_J0049"
        Sql += ",tb1.J0051 as tb1_J0051"
        Sql += ",tb1.J0052 as tb1_J0052"
        Sql += ",tb1.J0053 as tb1_J0053"
        Sql += ",tb1.J0054 as tb1_J0054"
        Sql += ",tb1.J0055 as tb1_J0055"
        Sql += ",tb1.J0056 as tb1_J0056"
        Sql += ",tb1.J0057 as tb1_J0057"
        Sql += ",tb1.J0058 as tb1_J0058"
        Sql += ",tb1.J0059 as tb1_J0059"
        Sql += ",tb1.J0061 as tb1_J0061"
        Sql += ",tb1.J0062 as tb1_J0062"
        Sql += ",tb1.J0063 as tb1_J0063"
        Sql += ",tb1.J0071 as tb1_J0071"
        Sql += ",tb1.J0072 as tb1_J0072"
        Sql += ",tb1.J0073 as tb1_J0073"
        Sql += ",tb1.J0075 as tb1_J0075"
        Sql += ",tb1.J0076 as tb1_J0076"
        Sql += ",tb1.J0078 as tb1_J0078"
        Sql += ",tb1.J0079 as tb1_J0079"
        Sql += ",tb1.J0081 as tb1_J0081"
        Sql += ",tb1.J0082 as tb1_J0082"
        Sql += ",tb1.J0083 as tb1_J0083"
        Sql += ",tb1.J0085 as tb1_J0085"
        Sql += ",tb1.J0086 as tb1_J0086"
        Sql += ",tb1.J0088 as tb1_J0088"
        Sql += ",tb1.J0089 as tb1_J0089"
        Sql += ",tb1.J0091 as tb1_J0091"
        Sql += ",tb1.J0092 as tb1_J0092"
        Sql += ",tb1.J0093 as tb1_J0093"
        Sql += ",tb1.J0095 as tb1_J0095"
        Sql += ",tb1.J0096 as tb1_J0096"
        Sql += ",tb1.J0098 as tb1_J0098"
        Sql += ",tb1.J0099 as tb1_J0099"
        Sql += ",tb1.J0101 as tb1_J0101"
        Sql += ",tb1.J0102 as tb1_J0102"
        Sql += ",tb1.J0103 as tb1_J0103"
        Sql += ",tb1.J0105 as tb1_J0105"
        Sql += ",tb1.J0106 as tb1_J0106"
        Sql += ",tb1.J0108 as tb1_J0108"
        Sql += ",tb1.J0109 as tb1_J0109"
        Sql += ",tb1.J0111 as tb1_J0111"
        Sql += ",tb1.J0112 as tb1_J0112"
        Sql += ",tb1.J0113 as tb1_J0113"
        Sql += ",tb1.J0115 as tb1_J0115"
        Sql += ",tb1.J0116 as tb1_J0116"
        Sql += ",tb1.J0118 as tb1_J0118"
        Sql += ",tb1.J0119 as tb1_J0119"
        Sql += ",tb1.J0121 as tb1_J0121"
        Sql += ",tb1.J0122 as tb1_J0122"
        Sql += ",tb1.J0123 as tb1_J0123"
        Sql += ",tb1.J0131 as tb1_J0131"
        Sql += ",tb1.J0132 as tb1_J0132"
        Sql += ",tb1.J0133 as tb1_J0133"
        Sql += ",tb1.J0134 as tb1_J0134"
        Sql += ",tb1.J0135 as tb1_J0135"
        Sql += ",tb1.J0136 as tb1_J0136"
        Sql += ",tb1.J0137 as tb1_J0137"
        Sql += ",tb1.J0138 as tb1_J0138"
        Sql += ",tb1.J0139 as tb1_J0139"
        Sql += ",tb1.J0141 as tb1_J0141"
        Sql += ",tb1.J0142 as tb1_J0142"
        Sql += ",tb1.J0143 as tb1_J0143"
        Sql += ",tb1.J0144 as tb1_J0144"
        Sql += ",tb1.J0145 as tb1_J0145"
        Sql += ",tb1.J0146 as tb1_J0146"
        Sql += ",tb1.J0147 as tb1_J0147"
        Sql += ",tb1.J0148 as tb1_J0148"
        Sql += ",tb1.J0149 as tb1_J0149"
        Sql += ",tb1.J0151 as tb1_J0151"
        Sql += ",tb1.J0152 as tb1_J0152"
        Sql += ",tb1.J0161 as tb1_J0161"
        Sql += ",tb1.J0162 as tb1_J0162"
        Sql += ",tb1.J0163 as tb1_J0163"
        Sql += ",tb1.J0165 as tb1_J0165"
        Sql += ",tb1.J0166 as tb1_J0166"
        Sql += ",tb1.J0167 as tb1_J0167"
        Sql += ",tb1.J0168 as tb1_J0168"
        Sql += ",tb1.J0169 as tb1_J0169"
        Sql += ",tb1.J0171 as tb1_J0171"
        Sql += ",tb1.J0172 as tb1_J0172"
        Sql += ",tb1.J0173 as tb1_J0173"
        Sql += ",tb1.J0175 as tb1_J0175"
        Sql += ",tb1.J0176 as tb1_J0176"
        Sql += ",tb1.J0177 as tb1_J0177"
        Sql += ",tb1.J0178 as tb1_J0178"
        Sql += ",tb1.J0179 as tb1_J0179"
        Sql += ",tb1.J0181 as tb1_J0181"
        Sql += ",tb1.J0182 as tb1_J0182"
        Sql += ",tb1.J0191 as tb1_J0191"
        Sql += ",tb1.J0192 as tb1_J0192"
        Sql += ",tb1.J0193 as tb1_J0193"
        ' Each of the ten flags governs one block's derived pair. A flag of 0 means the pair is
        ' recalculated from the raw columns; any other value keeps the stored figures, which are
        ' then written back unchanged.
        Sql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        Sql += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        Sql += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        Sql += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        Sql += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        Sql += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        Sql += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        Sql += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        Sql += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        Sql += ",tb1.入力フラグ10 as tb1_入力フラグ10"

        ' Every selected row is later updated through its PKSEQ, so PKSEQ must stay in the column
        ' list above.
        Sql += " from JISY08K7 as tb1"
        ' Traced for gikbn1 = 0, the first bracket becomes HCD = InsurerNumber and 0 = 0, while
        ' the second ends in 0= 1 and is false, so only that insurer qualifies. For gikbn1 = 1 the
        ' first bracket is false, and any row whose insurer has SEL = 1 in 保険者マスタ qualifies. The
        ' HCD range 300 to 887 and KBN '7115' apply in both cases. FiscalYear is inserted in
        ' quotes, and the two numbers are inserted bare.
        Sql += "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " (" & "(" & "tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0" & ")" & " or " & "(" & " (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)" & ")" & " " & " and " & " tb1.HCD between 300 and 887 " & " and " & " tb1.KBN = '7115' "

        Try
            ' The object ExecuteSql2 returns is cast to OdbcDataReader. Any other type raises
            ' InvalidCastException, which the Catch wraps like every other failure.
            R_Reader = CType(_database.ExecuteSql2(Sql), System.Data.Odbc.OdbcDataReader)

            ' An empty result skips the loop entirely, and the method still returns True with no
            ' row changed.
            If R_Reader.HasRows = True Then

                ' Each Read moves to the next row, and every value in the UPDATE comes from the
                ' current row, so each row's statement is built and executed before the next Read.
                Do Until R_Reader.Read = False

                    ' nendo is used only as the year in the 基礎率 lookup, while the JISY08KF712
                    ' lookups below embed the raw tb1_NENDO value instead.
                    Dim nendo As Date = CDate(R_Reader("tb1_NENDO"))
                    Dim kbn As String = CStr(R_Reader("tb1_KBN"))

                    ' CDec throws on a NULL column value, so a NULL in any of these source columns
                    ' stops the run through the Catch.
                    Dim j0011 As Decimal = CDec(R_Reader("tb1_J0011"))
                    Dim j0012 As Decimal = CDec(R_Reader("tb1_J0012"))
                    Dim j0015 As Decimal = CDec(R_Reader("tb1_J0015"))
                    Dim j0016 As Decimal = CDec(R_Reader("tb1_J0016"))
                    Dim j0017 As Decimal = CDec(R_Reader("tb1_J0017"))

                    ' The 08 and 09 figures of each lookup group (1508/1509 here, then 2508/2509,
                    ' 3508/3509 and 4508/4509) are kept in locals because each is used twice: once
                    ' in a subtotal and once as the value written to J0028/J0029, J0048/J0049,
                    ' J0088/J0089 or J0108/J0109. Every lookup filters JISY08KF712 on the current
                    ' row's NENDO, TCD, HCD and KBN.
                    Dim j1508 As Decimal = Refer2("JISY08KF712",
                                                    "J1508",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")
                    Dim j1509 As Decimal = Refer2("JISY08KF712",
                                                    "J1509",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")

                    ' j0031 to j0037 feed the flag-02 block, whose derived pair is j0038/j0039.
                    Dim j0031 As Decimal = CDec(R_Reader("tb1_J0031"))
                    Dim j0032 As Decimal = CDec(R_Reader("tb1_J0032"))
                    Dim j0034 As Decimal = CDec(R_Reader("tb1_J0034"))
                    Dim j0035 As Decimal = CDec(R_Reader("tb1_J0035"))
                    Dim j0036 As Decimal = CDec(R_Reader("tb1_J0036"))
                    Dim j0037 As Decimal = CDec(R_Reader("tb1_J0037"))

                    Dim j2508 As Decimal = Refer2("JISY08KF712",
                                                    "J2508",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")
                    Dim j2509 As Decimal = Refer2("JISY08KF712",
                                                    "J2509",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")

                    ' j0051 to j0057 feed the flag-03 block, and j0071 to j0076 feed the flag-04
                    ' block.
                    Dim j0051 As Decimal = CDec(R_Reader("tb1_J0051"))
                    Dim j0052 As Decimal = CDec(R_Reader("tb1_J0052"))
                    Dim j0054 As Decimal = CDec(R_Reader("tb1_J0054"))
                    Dim j0055 As Decimal = CDec(R_Reader("tb1_J0055"))
                    Dim j0056 As Decimal = CDec(R_Reader("tb1_J0056"))
                    Dim j0057 As Decimal = CDec(R_Reader("tb1_J0057"))
                    Dim j0071 As Decimal = CDec(R_Reader("tb1_J0071"))
                    Dim j0072 As Decimal = CDec(R_Reader("tb1_J0072"))
                    Dim j0075 As Decimal = CDec(R_Reader("tb1_J0075"))
                    Dim j0076 As Decimal = CDec(R_Reader("tb1_J0076"))

                    Dim j3508 As Decimal = Refer2("JISY08KF712",
                                                    "J3508",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")
                    Dim j3509 As Decimal = Refer2("JISY08KF712",
                                                    "J3509",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")

                    ' j0091 to j0096 feed the flag-05 block, and j0111 to j0116 below feed the
                    ' flag-06 block.
                    Dim j0091 As Decimal = CDec(R_Reader("tb1_J0091"))
                    Dim j0092 As Decimal = CDec(R_Reader("tb1_J0092"))
                    Dim j0095 As Decimal = CDec(R_Reader("tb1_J0095"))
                    Dim j0096 As Decimal = CDec(R_Reader("tb1_J0096"))

                    Dim j4508 As Decimal = Refer2("JISY08KF712",
                                                    "J4508",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")
                    Dim j4509 As Decimal = Refer2("JISY08KF712",
                                                    "J4509",
                                                    "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                                    "")

                    Dim j0111 As Decimal = CDec(R_Reader("tb1_J0111"))
                    Dim j0112 As Decimal = CDec(R_Reader("tb1_J0112"))
                    Dim j0115 As Decimal = CDec(R_Reader("tb1_J0115"))
                    Dim j0116 As Decimal = CDec(R_Reader("tb1_J0116"))

                    ' j0131 to j0177 feed the blocks of flags 07 to 10. These blocks stay out of
                    ' the j0061 and j0121 subtotals and form their own pairs, j0151/j0152 and
                    ' j0181/j0182.
                    Dim j0131 As Decimal = CDec(R_Reader("tb1_J0131"))
                    Dim j0132 As Decimal = CDec(R_Reader("tb1_J0132"))
                    Dim j0134 As Decimal = CDec(R_Reader("tb1_J0134"))
                    Dim j0135 As Decimal = CDec(R_Reader("tb1_J0135"))
                    Dim j0136 As Decimal = CDec(R_Reader("tb1_J0136"))
                    Dim j0141 As Decimal = CDec(R_Reader("tb1_J0141"))
                    Dim j0142 As Decimal = CDec(R_Reader("tb1_J0142"))
                    Dim j0145 As Decimal = CDec(R_Reader("tb1_J0145"))
                    Dim j0146 As Decimal = CDec(R_Reader("tb1_J0146"))
                    Dim j0147 As Decimal = CDec(R_Reader("tb1_J0147"))
                    Dim j0161 As Decimal = CDec(R_Reader("tb1_J0161"))
                    Dim j0162 As Decimal = CDec(R_Reader("tb1_J0162"))
                    Dim j0165 As Decimal = CDec(R_Reader("tb1_J0165"))
                    Dim j0166 As Decimal = CDec(R_Reader("tb1_J0166"))
                    Dim j0171 As Decimal = CDec(R_Reader("tb1_J0171"))
                    Dim j0172 As Decimal = CDec(R_Reader("tb1_J0172"))
                    Dim j0175 As Decimal = CDec(R_Reader("tb1_J0175"))
                    Dim j0176 As Decimal = CDec(R_Reader("tb1_J0176"))
                    Dim j0177 As Decimal = CDec(R_Reader("tb1_J0177"))

                    ' j0001 is the rate read from 基礎率 for this row's year with 区分コード 13. It enters
                    ' the derived j0139 and j0169 and is also written to J0001, so it must be
                    ' fetched before those two values are computed.
                    Dim j0001 As Decimal = Refer2("基礎率",
                                                    "率",
                                                    "年度 = " & "'" & nendo & "'" & " And " & "区分コード = 13",
                                                    "")


                    'Ｊ0018 （釧路 : 13)入力フラグ01 が 0 の時
                    Dim j0018 As Decimal = If(R_Reader("tb1_入力フラグ01") = 0,
                                              j0011 - j0015,
                                              R_Reader("tb1_J0018"))

                    'Ｊ0019 （釧路 : 13)入力フラグ01 が 0 の時
                    Dim j0019 As Decimal = If(R_Reader("tb1_入力フラグ01") = 0,
                                              j0012 + j0017,
                                              R_Reader("tb1_J0019"))

                    'Ｊ0038 （釧路 : 13)入力フラグ02 が 0 の時
                    Dim j0038 As Decimal = If(R_Reader("tb1_入力フラグ02") = 0,
                                              j0031 - j0035,
                                              R_Reader("tb1_J0038"))

                    'Ｊ0039 （釧路 : 13)入力フラグ02 が 0 の時
                    Dim j0039 As Decimal = If(R_Reader("tb1_入力フラグ02") = 0,
                                            _common.Round(j0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - j0034 + j0037,
                                            R_Reader("tb1_J0039"))

                    'J0058 （釧路 : 13) 入力フラグ03 が 0 の時
                    Dim j0058 As Decimal = If(R_Reader("tb1_入力フラグ03") = 0,
                                              j0051 - j0055,
                                              R_Reader("tb1_J0058"))

                    'Ｊ0059 （釧路 : 13)入力フラグ03 が 0 の時
                    Dim j0059 As Decimal = If(R_Reader("tb1_入力フラグ03") = 0,
                                              _common.Round(j0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - j0054 + j0057,
                                              R_Reader("tb1_J0059"))

                    ' j0061 adds the chosen first values of blocks 01 to 03 to the 1508 and 2508
                    ' lookups, for example 720 + 40 + 500 + 30 + 300 = 1590. Because j0018, j0038
                    ' and j0058 were already chosen by their flags, stored overrides flow into
                    ' this total, while the total itself is recalculated for every row.
                    Dim j0061 As Decimal = j0018 + j1508 + j0038 + j2508 + j0058

                    ' j0062 is the matching sum over the second values j0019, j0039 and j0059 plus
                    ' the 1509 and 2509 lookups.
                    Dim j0062 As Decimal = j0019 + j1509 + j0039 + j2509 + j0059

                    ' Blocks 04 to 06 differ from blocks 01 to 03. When the flag is 0, the second
                    ' value is simply the raw second column (j0072 here), with no rounding or
                    ' added term.
                    Dim j0078 As Decimal = If(R_Reader("tb1_入力フラグ04") = 0,
                                              j0071 - j0075,
                                              R_Reader("tb1_J0078"))

                    Dim j0079 As Decimal = If(R_Reader("tb1_入力フラグ04") = 0,
                                              j0072,
                                              R_Reader("tb1_J0079"))

                    ' With flag 05 at 0, j0098 = j0091 - j0095, for example 900 - 100 = 800. A
                    ' nonzero flag keeps the stored J0098 and J0099.
                    Dim j0098 As Decimal = If(R_Reader("tb1_入力フラグ05") = 0,
                                              j0091 - j0095,
                                              R_Reader("tb1_J0098"))

                    'Ｊ0099 （釧路 : 13)入力フラグ05 が 0 の時
                    Dim j0099 As Decimal = If(R_Reader("tb1_入力フラグ05") = 0,
                                              j0092,
                                              R_Reader("tb1_J0099"))

                    'J0118 （釧路 : 13)入力フラグ06 が 0 の時
                    Dim j0118 As Decimal = If(R_Reader("tb1_入力フラグ06") = 0,
                                              j0111 - j0115,
                                              R_Reader("tb1_J0118"))

                    'Ｊ0119 （釧路 : 13)入力フラグ06 が 0 の時
                    Dim j0119 As Decimal = If(R_Reader("tb1_入力フラグ06") = 0,
                                              j0112,
                                              R_Reader("tb1_J0119"))

                    ' j0121 and j0122 mirror j0061 and j0062 for blocks 04 to 06, using the
                    ' 3508/4508 and 3509/4509 lookups in place of the 15xx and 25xx figures.
                    Dim j0121 As Decimal = j0078 + j3508 + j0098 + j4508 + j0118

                    Dim j0122 As Decimal = j0079 + j3509 + j0099 + j4509 + j0119

                    'Ｊ0138 （釧路 : 13)入力フラグ07 が 0 の時
                    Dim j0138 As Decimal = If(R_Reader("tb1_入力フラグ07") = 0,
                                              j0131 - j0135,
                                              R_Reader("tb1_J0138"))

                    ' With flag 07 at 0, j0139 takes the pattern of j0039 but replaces the added
                    ' raw column with a second rounded term, j0138 times the rate j0001. For j0138
                    ' = 1000 and j0001 = 0.1, the two values handed to Round are 700 and 100, so
                    ' the result is 700 - j0134 + 100 if both are whole. j0138 must be settled
                    ' first, since both terms depend on it.
                    Dim j0139 As Decimal = If(R_Reader("tb1_入力フラグ07") = 0,
                                              _common.Round(j0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - j0134 + _common.Round(j0138 * j0001, 0, enmRoundType.ROUND_DOWN),
                                              R_Reader("tb1_J0139"))

                    ' Block 08 follows the block-01 pattern: a difference for j0148, and j0142 +
                    ' j0147 for j0149.
                    Dim j0148 As Decimal = If(R_Reader("tb1_入力フラグ08") = 0,
                                              j0141 - j0145,
                                              R_Reader("tb1_J0148"))

                    'Ｊ0149 （釧路 : 13)入力フラグ08 が 0 の時
                    Dim j0149 As Decimal = If(R_Reader("tb1_入力フラグ08") = 0,
                                              j0142 + j0147,
                                              R_Reader("tb1_J0149"))

                    ' j0151 and j0152 pair only blocks 07 and 08; no lookup figures are added
                    ' here.
                    Dim j0151 As Decimal = j0138 + j0148
                    Dim j0152 As Decimal = j0139 + j0149

                    ' With flag 09 at 0, j0169 depends only on j0168 and the rate. Because 0.7 is
                    ' a Double literal, j0168 * (0.7 + j0001) is evaluated in Double, and CDec
                    ' brings it back to Decimal before rounding. For j0168 = 1000 and j0001 = 0.1,
                    ' the value handed to Round is 800.
                    Dim j0168 As Decimal = If(R_Reader("tb1_入力フラグ09") = 0,
                                              j0161 - j0165,
                                              R_Reader("tb1_J0168"))

                    'Ｊ0169 （釧路 : 13)入力フラグ09 が 0 の時
                    Dim j0169 As Decimal = If(R_Reader("tb1_入力フラグ09") = 0,
                                              _common.Round(CDec(j0168 * (0.7 + j0001)), 0, enmRoundType.ROUND_DOWN),
                                              R_Reader("tb1_J0169"))

                    ' Block 10 repeats the block-08 pattern with j0171 to j0177.
                    Dim j0178 As Decimal = If(R_Reader("tb1_入力フラグ10") = 0,
                                              j0171 - j0175,
                                              R_Reader("tb1_J0178"))

                    Dim j0179 As Decimal = If(R_Reader("tb1_入力フラグ10") = 0,
                                              j0172 + j0177,
                                              R_Reader("tb1_J0179"))

                    ' j0181 and j0182 pair blocks 09 and 10 the same way j0151 and j0152 pair
                    ' blocks 07 and 08.
                    Dim j0181 As Decimal = j0168 + j0178

                    Dim j0182 As Decimal = j0169 + j0179

                    ' The grand totals add the four subtotal pairs, for example j0061 1590 + j0121
                    ' 2000 + j0151 800 + j0181 600 = 4990 for j0191.
                    Dim j0191 As Decimal = j0061 + j0121 + j0151 + j0181

                    Dim j0192 As Decimal = j0062 + j0122 + j0152 + j0182


                    ' Each value is appended with &, which turns a Decimal into text using the
                    ' current culture's formatting. The SET list is built purely from the locals
                    ' above, so its order has no effect on the result.
                    Sql = "UPDATE JISY08K7 SET "

                    'Ｊ0001 （釧路 : 13)
                    Sql += " J0001 = " & " " & j0001

                    'Ｊ0013 （釧路 : 13)
                    Sql += ",J0013 = " & " " & (j0011 - j0012 - j0015 - j0016)

                    'Ｊ0018 （釧路 : 13)入力フラグ01 が 0 の時
                    Sql += ",J0018 = " & " " & j0018

                    'Ｊ0019 （釧路 : 13)入力フラグ01 が 0 の時
                    Sql += ",J0019 = " & " " & j0019

                    'Ｊ0021 （釧路 : 13)
                    Sql += ",J0021 = " & " " & Refer2("JISY08KF712",
                                       "J1501",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")

                    'Ｊ0022 （釧路 : 13)
                    Sql += ",J0022 = " & " " & Refer2("JISY08KF712",
                                       "J1502",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")

                    'Ｊ0023 （釧路 : 13)
                    Sql += ",J0023 = " & " " & Refer2("JISY08KF712",
                                       "J1503",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")

                    'Ｊ0024 （釧路 : 13)
                    Sql += ",J0024 = " & " " & Refer2("JISY08KF712",
                                      "J1311",
                                      "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                      "")

                    'Ｊ0025 （釧路 : 13)
                    Sql += ",J0025 = " & " " & Refer2("JISY08KF712",
                                      "J1504",
                                      "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                      "")

                    'Ｊ0026 （釧路 : 13)
                    Sql += ",J0026 = " & " " & Refer2("JISY08KF712",
                                      "J1505",
                                      "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                      "")

                    'Ｊ0027 （釧路 : 13)
                    Sql += ",J0027 = " & " " & Refer2("JISY08KF712",
                                      "J1506",
                                      "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                      "")

                    'Ｊ0028 （釧路 : 13)
                    Sql += ",J0028 = " & " " & j1508

                    'Ｊ0029 （釧路 : 13)
                    Sql += ",J0029 = " & " " & j1509

                    'Ｊ0033 （釧路 : 13)
                    Sql += ",J0033 = " & " " & (j0031 - j0032 - j0035 - j0036)

                    'Ｊ0038 （釧路 : 13)入力フラグ02 が 0 の時
                    Sql += ",J0038 = " & " " & j0038

                    'Ｊ0039 （釧路 : 13)入力フラグ02 が 0 の時
                    Sql += ",J0039 = " & " " & j0039

                    'Ｊ0041 （釧路 : 13)
                    Sql += ",J0041 = " & " " & Refer2("JISY08KF712",
                                       "J2501",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0042 （釧路 : 13)
                    Sql += ",J0042 = " & " " & Refer2("JISY08KF712",
                                       "J2502",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0043 （釧路 : 13)
                    Sql += ",J0043 = " & " " & Refer2("JISY08KF712",
                                       "J2503",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0044 （釧路 : 13)
                    Sql += ",J0044 = " & " " & Refer2("JISY08KF712",
                                       "J2311",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0045 （釧路 : 13)
                    Sql += ",J0045 = " & " " & Refer2("JISY08KF712",
                                       "J2504",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0046 （釧路 : 13)
                    Sql += ",J0046 = " & " " & Refer2("JISY08KF712",
                                       "J2505",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0047 （釧路 : 13)
                    Sql += ",J0047 = " & " " & Refer2("JISY08KF712",
                                       "J2506",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0048 （釧路 : 13)
                    Sql += ",J0048 = " & " " & j2508

                    'Ｊ0049 （釧路 : 13)
                    Sql += ",J0049 = " & " " & j2509

                    'Ｊ0053 （釧路 : 13)
                    Sql += ",J0053 = " & " " & (j0051 - j0052 - j0055 - j0056)


                    'Ｊ0058 （釧路 : 13)入力フラグ03 が 0 の時
                    Sql += ",J0058 = " & " " & j0058

                    'Ｊ0059 （釧路 : 13)入力フラグ03 が 0 の時
                    Sql += ",J0059 = " & " " & j0059


                    ' J0061 and J0062 carry no flag and are written on every update, even when all
                    ' their parts were kept as stored.
                    Sql += ",J0061 = " & " " & j0061
                    Sql += ",J0062 = " & " " & j0062

                    ' J0063 and, further down, J0123 are written as 0 on every update, whatever
                    ' they held before.
                    Sql += ",J0063 = " & " " & 0


                    ' Each J00x3 column, from J0013 through J0173, is a block's first raw value
                    ' minus its second, fifth and sixth, for example 1000 - 200 - 50 - 30 = 720.
                    ' These differences ignore the flags and feed no total.
                    Sql += ",J0073 = " & " " & (j0071 - j0072 - j0075 - j0076)

                    'Ｊ0078 （釧路 : 13)入力フラグ04 が 0 の時
                    Sql += ",J0078 = " & " " & j0078

                    'Ｊ0079 （釧路 : 13)入力フラグ04 が 0 の時
                    Sql += ",J0079 = " & " " & j0079

                    'Ｊ0081 （釧路 : 13)
                    Sql += ",J0081 = " & " " & Refer2("JISY08KF712",
                                              "J3501",
                                              "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                              "")
                    'Ｊ0082 （釧路 : 13)
                    Sql += ",J0082 = " & " " & Refer2("JISY08KF712",
                                              "J3502",
                                              "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                              "")
                    'Ｊ0083 （釧路 : 13)
                    Sql += ",J0083 = " & " " & Refer2("JISY08KF712",
                                              "J3503",
                                              "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                              "")
                    'Ｊ0085 （釧路 : 13)
                    Sql += ",J0085 = " & " " & Refer2("JISY08KF712",
                                      "J3504",
                                      "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                      "")
                    'Ｊ0086 （釧路 : 13)
                    Sql += ",J0086 = " & " " & Refer2("JISY08KF712",
                                      "J3505",
                                      "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                      "")

                    'Ｊ0088 （釧路 : 13)
                    Sql += ",J0088 = " & " " & j3508

                    'Ｊ0089 （釧路 : 13)
                    Sql += ",J0089 = " & " " & j3509

                    ' The flag-05 block's difference, built from j0091, j0092, j0095 and j0096
                    ' like the others.
                    Sql += ",J0093 = " & " " & (j0091 - j0092 - j0095 - j0096)

                    'Ｊ0098 （釧路 : 13)入力フラグ05 が 0 の時
                    Sql += ",J0098 = " & " " & j0098

                    'Ｊ0099 （釧路 : 13)入力フラグ05 が 0 の時
                    Sql += ",J0099 = " & " " & j0099

                    'Ｊ0101 （釧路 : 13)
                    Sql += ",J0101 = " & " " & Refer2("JISY08KF712",
                                       "J4501",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0102 （釧路 : 13)
                    Sql += ",J0102 = " & " " & Refer2("JISY08KF712",
                                       "J4502",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0103 （釧路 : 13)
                    Sql += ",J0103 = " & " " & Refer2("JISY08KF712",
                                       "J4503",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0105 （釧路 : 13)
                    Sql += ",J0105 = " & " " & Refer2("JISY08KF712",
                                       "J4504",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")
                    'Ｊ0106 （釧路 : 13)
                    Sql += ",J0106 = " & " " & Refer2("JISY08KF712",
                                       "J4505",
                                       "NENDO = " & "'" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD") & " And " & "KBN" & " = " & "'" & kbn & "'",
                                       "")

                    'Ｊ0108 （釧路 : 13)
                    Sql += ",J0108 = " & " " & j4508

                    'Ｊ0109 （釧路 : 13)
                    Sql += ",J0109 = " & " " & j4509

                    ' The flag-06 block's difference, built from j0111, j0112, j0115 and j0116.
                    Sql += ",J0113 = " & " " & (j0111 - j0112 - j0115 - j0116)

                    'J0118 （釧路 : 13)入力フラグ06 が 0 の時
                    Sql += ",J0118 = " & " " & j0118

                    'Ｊ0119 （釧路 : 13)入力フラグ06 が 0 の時
                    Sql += ",J0119 = " & " " & j0119


                    'Ｊ0121 （釧路 : 13)
                    Sql += ",J0121 = " & " " & j0121

                    'Ｊ0122 （釧路 : 13)
                    Sql += ",J0122 = " & " " & j0122

                    'Ｊ0123 （釧路 : 13)
                    Sql += ",J0123 = " & " " & 0


                    ' Blocks 07 to 10 write their differences the same way, starting here with
                    ' j0131 to j0136.
                    Sql += ",J0133 = " & " " & (j0131 - j0132 - j0135 - j0136)

                    'Ｊ0138 （釧路 : 13)入力フラグ07 が 0 の時
                    Sql += ",J0138 = " & " " & j0138

                    'Ｊ0139 （釧路 : 13)入力フラグ07 が 0 の時
                    Sql += ",J0139 = " & " " & j0139


                    ' The flag-08 block's difference, built from j0141, j0142, j0145 and j0146.
                    Sql += ",J0143 = " & " " & (j0141 - j0142 - j0145 - j0146)


                    'Ｊ0148 （釧路 : 13)入力フラグ08 が 0 の時
                    Sql += ",J0148 = " & " " & j0148

                    'Ｊ0149 （釧路 : 13)入力フラグ08 が 0 の時
                    Sql += ",J0149 = " & " " & j0149

                    'Ｊ0151 （釧路 : 13)
                    Sql += ",J0151 = " & " " & j0151

                    'Ｊ0152 （釧路 : 13)
                    Sql += ",J0152 = " & " " & j0152

                    ' The flag-09 block's difference, built from j0161, j0162, j0165 and j0166.
                    Sql += ",J0163 = " & " " & (j0161 - j0162 - j0165 - j0166)


                    'Ｊ0168 （釧路 : 13)入力フラグ09 が 0 の時
                    Sql += ",J0168 = " & " " & j0168

                    'Ｊ0169 （釧路 : 13)入力フラグ09 が 0 の時
                    Sql += ",J0169 = " & " " & j0169


                    ' The flag-10 block's difference, built from j0171, j0172, j0175 and j0176.
                    Sql += ",J0173 = " & " " & (j0171 - j0172 - j0175 - j0176)


                    'Ｊ0178 （釧路 : 13)入力フラグ10 が 0 の時
                    Sql += ",J0178 = " & " " & j0178

                    'Ｊ0179 （釧路 : 13)入力フラグ10 が 0 の時
                    Sql += ",J0179 = " & " " & j0179
                    'Ｊ0181 （釧路 : 13)
                    Sql += ",J0181 = " & " " & j0181
                    'Ｊ0182 （釧路 : 13)
                    Sql += ",J0182 = " & " " & j0182

                    ' The grand totals are written as computed above, so they always agree with
                    ' the subtotals written in the same statement.
                    Sql += ",J0191 = " & " " & j0191
                    Sql += ",J0192 = " & " " & j0192

                    ' J0193 is j0192 divided by j0191, rounded to 8 places, with the zero check
                    ' writing 0 instead of dividing by zero. For j0192 = 1000 and j0191 = 3000,
                    ' the value handed to Round is 0.3333333333…
                    Sql += ",J0193 = " & " " & If(j0191 = 0, 0, _common.Round(j0192 / j0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ ties the statement to the row just read, so each row receives only its
                    ' own computed values. The trailing semicolon is part of the text sent to
                    ' ExecuteSql.
                    Sql += " where PKSEQ = " & R_Reader("tb1_PKSEQ") & ";"

                    ' One UPDATE runs per row read, while the reader is still positioned on that
                    ' row.
                    _database.ExecuteSql(Sql)

                Loop

            End If

            ' Reached only after the loop ends or is skipped for an empty result.
            bln = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name in the
            ' message identifies which updater failed.
            Throw New Exception("J070115更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, and is skipped only when the query never produced
            ' a reader.
            If R_Reader IsNot Nothing Then
                R_Reader.Dispose()
            End If
        End Try

        Return bln

    End Function

End Class
