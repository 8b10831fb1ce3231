Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    '============================================================================================
    '　上記給付管理のデータより任用職員医療費で更新（政管とは別）　2022/01/06
    '--------------------------------------------------------------------------------------------
    Public Function J070112更(gikbn1 As Integer) As Boolean

        ' Recalculates every JISY08K7 row of KBN 7112 for the fiscal year and prefecture. It
        ' returns True after all rows are updated, or throws. When gikbn1 is 0 only InsurerNumber
        ' is processed. When it is 1, every insurer flagged SEL = 1 in 保険者マスタ is processed. Any
        ' other value matches no row.
        Dim myReader As OdbcDataReader = Nothing
        ' rtn is set to True only as the last step of the Try block, and every error rethrows from
        ' the Catch, so False is never returned on the paths shown.
        Dim rtn As Boolean = False
        ' strsql first holds the SELECT and is later reassigned for each row's UPDATE. This works
        ' because the SELECT has already been passed to ExecuteSql2 before the loop starts reusing
        ' the variable.
        Dim strsql As String = ""

        ' Every one of these work variables is assigned again on each row, in both branches of
        ' each flag test, so no value carries over from the previous record.
        Dim w_J0001 As Decimal : Dim w_J0002 As Decimal : Dim w_J0003 As Decimal
        ' w_J0001 to w_J0008 are not read from JISY08K7. They hold four price pairs looked up in
        ' JISY08KF712 (J1508/J1509, J2508/J2509, J3508/J3509, J4508/J4509). The first two pairs
        ' feed J0061/J0062, and the last two feed J0121/J0122.
        Dim w_J0004 As Decimal : Dim w_J0005 As Decimal : Dim w_J0006 As Decimal
        ' w_R1 holds the 基礎率 rate for 区分コード 13 of the row's year, rounded to 8 decimals. It is
        ' used by the J0139 and J0169 charges and is written to J0001. Because the lookup is keyed
        ' only by year and 区分コード 13, every row with the same NENDO gets the same rate.
        Dim w_J0007 As Decimal : Dim w_J0008 As Decimal : Dim w_R1 As Decimal

        ' First block, guarded by 入力フラグ01: J0011, J0012, J0015, J0016 and J0017 are read, and
        ' J0018/J0019 is the net amount and charge pair. J0016 enters only the J0013 difference,
        ' and J0017 is only added into J0019.
        Dim w_J0011 As Decimal : Dim w_J0012 As Decimal : Dim w_J0015 As Decimal
        Dim w_J0016 As Decimal : Dim w_J0017 As Decimal : Dim w_J0018 As Decimal
        Dim w_J0019 As Decimal

        ' Second block, guarded by 入力フラグ02. J0032 and J0036 enter only the stored J0033
        ' difference, while J0034 is subtracted from the J0039 charge and J0037 is added to it.
        Dim w_J0031 As Decimal : Dim w_J0032 As Decimal : Dim w_J0034 As Decimal
        Dim w_J0035 As Decimal : Dim w_J0036 As Decimal : Dim w_J0037 As Decimal
        Dim w_J0038 As Decimal : Dim w_J0039 As Decimal

        ' The third block, guarded by 入力フラグ03, works like the second. J0061/J0062 are the first
        ' subtotal pair: the first three blocks plus the first two price pairs.
        Dim w_J0051 As Decimal : Dim w_J0052 As Decimal : Dim w_J0054 As Decimal
        Dim w_J0055 As Decimal : Dim w_J0056 As Decimal : Dim w_J0057 As Decimal
        Dim w_J0058 As Decimal : Dim w_J0059 As Decimal : Dim w_J0061 As Decimal
        Dim w_J0062 As Decimal

        ' Blocks guarded by 入力フラグ04 (J0071 to J0079) and 05 (J0091 to J0099 below). Their charge
        ' is the second input copied unchanged.
        Dim w_J0071 As Decimal : Dim w_J0072 As Decimal : Dim w_J0075 As Decimal
        Dim w_J0076 As Decimal : Dim w_J0078 As Decimal : Dim w_J0079 As Decimal

        Dim w_J0091 As Decimal : Dim w_J0092 As Decimal : Dim w_J0095 As Decimal
        Dim w_J0096 As Decimal : Dim w_J0098 As Decimal : Dim w_J0099 As Decimal

        ' Block guarded by 入力フラグ06, plus J0121/J0122, the second subtotal pair over flags 04 to 06
        ' and the last two price pairs.
        Dim w_J0111 As Decimal : Dim w_J0112 As Decimal : Dim w_J0115 As Decimal
        Dim w_J0116 As Decimal : Dim w_J0118 As Decimal : Dim w_J0119 As Decimal
        Dim w_J0121 As Decimal : Dim w_J0122 As Decimal

        ' Block guarded by 入力フラグ07. Its charge J0139 is the only one that adds a separately
        ' rounded base-rate share.
        Dim w_J0131 As Decimal : Dim w_J0132 As Decimal : Dim w_J0134 As Decimal
        Dim w_J0135 As Decimal : Dim w_J0136 As Decimal : Dim w_J0138 As Decimal
        Dim w_J0139 As Decimal

        ' Block guarded by 入力フラグ08, plus J0151/J0152, the third subtotal pair, which sums flags 07
        ' and 08 with no price term.
        Dim w_J0141 As Decimal : Dim w_J0142 As Decimal : Dim w_J0145 As Decimal
        Dim w_J0146 As Decimal : Dim w_J0147 As Decimal : Dim w_J0148 As Decimal
        Dim w_J0149 As Decimal : Dim w_J0151 As Decimal : Dim w_J0152 As Decimal

        ' Block guarded by 入力フラグ09. Its charge J0169 applies 0.7 plus the base rate in one
        ' rounding.
        Dim w_J0161 As Decimal : Dim w_J0162 As Decimal : Dim w_J0165 As Decimal
        Dim w_J0166 As Decimal : Dim w_J0168 As Decimal : Dim w_J0169 As Decimal

        ' Block guarded by 入力フラグ10, plus J0181/J0182, the fourth subtotal pair over flags 09 and
        ' 10.
        Dim w_J0171 As Decimal : Dim w_J0172 As Decimal : Dim w_J0175 As Decimal
        Dim w_J0176 As Decimal : Dim w_J0177 As Decimal : Dim w_J0178 As Decimal
        Dim w_J0179 As Decimal : Dim w_J0181 As Decimal : Dim w_J0182 As Decimal

        ' Grand totals over the four subtotal pairs. Their ratio goes to J0193.
        Dim w_J0191 As Decimal : Dim w_J0192 As Decimal

        ' The reader fields below are read through these tb1_ aliases, so a column added here must
        ' keep the same alias form to be readable in the loop.
        strsql = "select "
        ' PKSEQ is the key of the UPDATE written for this row. NENDO, TCD and HCD, together with
        ' KBN, form the key of every JISY08KF712 lookup.
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.DIV as tb1_DIV"
        strsql += ",tb1.KBN as tb1_KBN"
        strsql += ",tb1.CHKKEY as tb1_CHKKEY"
        strsql += ",tb1.J0001 as tb1_J0001"
        ' J0011 to J0019 carry the first block's inputs and its stored pair J0018/J0019, which is
        ' read back whenever 入力フラグ01 is non-zero.
        strsql += ",tb1.J0011 as tb1_J0011"
        strsql += ",tb1.J0012 as tb1_J0012"
        strsql += ",tb1.J0013 as tb1_J0013"
        strsql += ",tb1.J0014 as tb1_J0014"
        strsql += ",tb1.J0015 as tb1_J0015"
        strsql += ",tb1.J0016 as tb1_J0016"
        strsql += ",tb1.J0017 as tb1_J0017"
        strsql += ",tb1.J0018 as tb1_J0018"
        strsql += ",tb1.J0019 as tb1_J0019"
        ' J0021 to J0029 are selected with the first block, and the UPDATE rewrites them from
        ' JISY08KF712 and the first price pair.
        strsql += ",tb1.J0021 as tb1_J0021"
        strsql += ",tb1.J0022 as tb1_J0022"
        strsql += ",tb1.J0023 as tb1_J0023"
        strsql += ",tb1.J0024 as tb1_J0024"
        strsql += ",tb1.J0025 as tb1_J0025"
        strsql += ",tb1.J0026 as tb1_J0026"
        strsql += ",tb1.J0027 as tb1_J0027"
        strsql += ",tb1.J0028 as tb1_J0028"
        strsql += ",tb1.J0029 as tb1_J0029"
        ' Each later block is selected the same way: its inputs, its stored difference column, and
        ' the stored pair that a non-zero flag keeps.
        strsql += ",tb1.J0031 as tb1_J0031"
        strsql += ",tb1.J0032 as tb1_J0032"
        strsql += ",tb1.J0033 as tb1_J0033"
        strsql += ",tb1.J0034 as tb1_J0034"
        strsql += ",tb1.J0035 as tb1_J0035"
        strsql += ",tb1.J0036 as tb1_J0036"
        strsql += ",tb1.J0037 as tb1_J0037"
        strsql += ",tb1.J0038 as tb1_J0038"
        strsql += ",tb1.J0039 as tb1_J0039"
        strsql += ",tb1.J0041 as tb1_J0041"
        strsql += ",tb1.J0042 as tb1_J0042"
        strsql += ",tb1.J0043 as tb1_J0043"
        strsql += ",tb1.J0044 as tb1_J0044"
        strsql += ",tb1.J0045 as tb1_J0045"
        strsql += ",tb1.J0046 as tb1_J0046"
        strsql += ",tb1.J0047 as tb1_J0047"
        strsql += ",tb1.J0048 as tb1_J0048"
        strsql += ",tb1.J0049 as tb1_J0049"
        strsql += ",tb1.J0051 as tb1_J0051"
        strsql += ",tb1.J0052 as tb1_J0052"
        strsql += ",tb1.J0053 as tb1_J0053"
        strsql += ",tb1.J0054 as tb1_J0054"
        strsql += ",tb1.J0055 as tb1_J0055"
        strsql += ",tb1.J0056 as tb1_J0056"
        strsql += ",tb1.J0057 as tb1_J0057"
        strsql += ",tb1.J0058 as tb1_J0058"
        strsql += ",tb1.J0059 as tb1_J0059"
        strsql += ",tb1.J0061 as tb1_J0061"
        strsql += ",tb1.J0062 as tb1_J0062"
        strsql += ",tb1.J0063 as tb1_J0063"
        ' For the fourth to sixth blocks the selection skips J0074 and J0077, J0094 and J0097, and
        ' J0114 and J0117. Each of those blocks reads only four inputs.
        strsql += ",tb1.J0071 as tb1_J0071"
        strsql += ",tb1.J0072 as tb1_J0072"
        strsql += ",tb1.J0073 as tb1_J0073"
        strsql += ",tb1.J0075 as tb1_J0075"
        strsql += ",tb1.J0076 as tb1_J0076"
        strsql += ",tb1.J0078 as tb1_J0078"
        strsql += ",tb1.J0079 as tb1_J0079"
        strsql += ",tb1.J0081 as tb1_J0081"
        strsql += ",tb1.J0082 as tb1_J0082"
        strsql += ",tb1.J0083 as tb1_J0083"
        strsql += ",tb1.J0085 as tb1_J0085"
        strsql += ",tb1.J0086 as tb1_J0086"
        strsql += ",tb1.J0088 as tb1_J0088"
        strsql += ",tb1.J0089 as tb1_J0089"
        strsql += ",tb1.J0091 as tb1_J0091"
        strsql += ",tb1.J0092 as tb1_J0092"
        strsql += ",tb1.J0093 as tb1_J0093"
        strsql += ",tb1.J0095 as tb1_J0095"
        strsql += ",tb1.J0096 as tb1_J0096"
        strsql += ",tb1.J0098 as tb1_J0098"
        strsql += ",tb1.J0099 as tb1_J0099"
        strsql += ",tb1.J0101 as tb1_J0101"
        strsql += ",tb1.J0102 as tb1_J0102"
        strsql += ",tb1.J0103 as tb1_J0103"
        strsql += ",tb1.J0105 as tb1_J0105"
        strsql += ",tb1.J0106 as tb1_J0106"
        strsql += ",tb1.J0108 as tb1_J0108"
        strsql += ",tb1.J0109 as tb1_J0109"
        strsql += ",tb1.J0111 as tb1_J0111"
        strsql += ",tb1.J0112 as tb1_J0112"
        strsql += ",tb1.J0113 as tb1_J0113"
        strsql += ",tb1.J0115 as tb1_J0115"
        strsql += ",tb1.J0116 as tb1_J0116"
        strsql += ",tb1.J0118 as tb1_J0118"
        strsql += ",tb1.J0119 as tb1_J0119"
        strsql += ",tb1.J0121 as tb1_J0121"
        strsql += ",tb1.J0122 as tb1_J0122"
        strsql += ",tb1.J0123 as tb1_J0123"
        strsql += ",tb1.J0131 as tb1_J0131"
        strsql += ",tb1.J0132 as tb1_J0132"
        strsql += ",tb1.J0133 as tb1_J0133"
        strsql += ",tb1.J0134 as tb1_J0134"
        strsql += ",tb1.J0135 as tb1_J0135"
        strsql += ",tb1.J0136 as tb1_J0136"
        strsql += ",tb1.J0137 as tb1_J0137"
        strsql += ",tb1.J0138 as tb1_J0138"
        strsql += ",tb1.J0139 as tb1_J0139"
        strsql += ",tb1.J0141 as tb1_J0141"
        strsql += ",tb1.J0142 as tb1_J0142"
        strsql += ",tb1.J0143 as tb1_J0143"
        strsql += ",tb1.J0144 as tb1_J0144"
        strsql += ",tb1.J0145 as tb1_J0145"
        strsql += ",tb1.J0146 as tb1_J0146"
        strsql += ",tb1.J0147 as tb1_J0147"
        strsql += ",tb1.J0148 as tb1_J0148"
        strsql += ",tb1.J0149 as tb1_J0149"
        strsql += ",tb1.J0151 as tb1_J0151"
        strsql += ",tb1.J0152 as tb1_J0152"
        strsql += ",tb1.J0161 as tb1_J0161"
        strsql += ",tb1.J0162 as tb1_J0162"
        strsql += ",tb1.J0163 as tb1_J0163"
        strsql += ",tb1.J0165 as tb1_J0165"
        strsql += ",tb1.J0166 as tb1_J0166"
        strsql += ",tb1.J0167 as tb1_J0167"
        strsql += ",tb1.J0168 as tb1_J0168"
        strsql += ",tb1.J0169 as tb1_J0169"
        strsql += ",tb1.J0171 as tb1_J0171"
        strsql += ",tb1.J0172 as tb1_J0172"
        strsql += ",tb1.J0173 as tb1_J0173"
        strsql += ",tb1.J0175 as tb1_J0175"
        strsql += ",tb1.J0176 as tb1_J0176"
        strsql += ",tb1.J0177 as tb1_J0177"
        strsql += ",tb1.J0178 as tb1_J0178"
        strsql += ",tb1.J0179 as tb1_J0179"
        strsql += ",tb1.J0181 as tb1_J0181"
        strsql += ",tb1.J0182 as tb1_J0182"
        strsql += ",tb1.J0191 as tb1_J0191"
        strsql += ",tb1.J0192 as tb1_J0192"
        strsql += ",tb1.J0193 as tb1_J0193"
        ' 入力フラグ01 to 10 map in order to the blocks that start at J0011, J0031, J0051, J0071,
        ' J0091, J0111, J0131, J0141, J0161 and J0171.
        strsql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        strsql += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        strsql += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        strsql += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        strsql += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        strsql += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        strsql += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        strsql += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        strsql += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        strsql += ",tb1.入力フラグ10 as tb1_入力フラグ10"

        ' JISY08K7 is both the source of this SELECT and the target of every UPDATE in the loop.
        strsql += " from JISY08K7 as tb1"

        ' gikbn1 is written into the SQL as a literal, and the OR picks the mode. When the 保険者マスタ
        ' subquery finds no row, the comparison is NULL and that insurer is left out. The HCD
        ' range 300 to 887 and KBN 7112 apply in both modes.
        strsql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                & " and   " & gikbn1.ToString & " = 0) " _
                & "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                & " and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.HCD between 300 and 887 " _
                & " and  tb1.KBN = '7112' "

        ' The query, every lookup, every conversion and every UPDATE run inside this one Try, so
        ' any failure is reported through the same Catch block.
        Try
            ' ExecuteSql2 returns the reader walked below. The reader stays open for the whole
            ' loop, so each ExecuteSql call runs while this SELECT is still being read, and the
            ' reader is disposed only in the Finally block.
            myReader = _database.ExecuteSql2(strsql)

            ' With no matching rows nothing is updated and the function still returns True.
            If myReader.HasRows Then

                ' Each pass reads one row, loads its inputs and the JISY08KF712 prices, resolves
                ' the ten blocks in a fixed order, computes the subtotals and grand totals, builds
                ' one UPDATE and sends it before the next Read. Nothing computed for one row is
                ' used for another.
                While myReader.Read

                    'キー項目設定
                    Dim w_NENDO As Date = myReader!tb1_NENDO
                    ' Because of the where clause this is always 7112. It is reused as the KBN key
                    ' of every JISY08KF712 lookup for this row.
                    Dim w_kbn As String = myReader!tb1_KBN

                    'チェック項目取得
                    w_J0011 = myReader!tb1_J0011
                    ' These implicit conversions from the reader require non-NULL columns. A NULL
                    ' raises InvalidCastException, which the Catch block wraps and rethrows.
                    w_J0012 = myReader!tb1_J0012
                    ' J0015 is subtracted in both J0018 and J0013.
                    w_J0015 = myReader!tb1_J0015
                    w_J0016 = myReader!tb1_J0016
                    ' J0017 is added to J0012 to give the J0019 charge when 入力フラグ01 is 0.
                    w_J0017 = myReader!tb1_J0017

                    '点数当り単価取得
                    w_J0001 = Refer2("JISY08KF712", "J1508", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")
                    ' Each of the four groups reads one price pair from JISY08KF712 under the same
                    ' NENDO, TCD, HCD and KBN key. The pair is later added into the subtotals and
                    ' also stored in J0028/J0029, J0048/J0049, J0088/J0089 and J0108/J0109.
                    w_J0002 = Refer2("JISY08KF712", "J1509", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")

                    'チェック項目取得
                    w_J0031 = myReader!tb1_J0031
                    ' J0032 and J0036 are read only for the J0033 difference, and J0034 and J0037
                    ' adjust the J0039 charge.
                    w_J0032 = myReader!tb1_J0032
                    w_J0034 = myReader!tb1_J0034
                    w_J0035 = myReader!tb1_J0035
                    w_J0036 = myReader!tb1_J0036
                    w_J0037 = myReader!tb1_J0037

                    '点数当り単価取得
                    w_J0003 = Refer2("JISY08KF712", "J2508", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")
                    ' The second price pair comes from J2508/J2509. Like the first pair, it is
                    ' summed into J0061/J0062.
                    w_J0004 = Refer2("JISY08KF712", "J2509", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")

                    'チェック項目取得
                    w_J0051 = myReader!tb1_J0051
                    ' J0052 and J0056 are read only for the J0053 difference, as in the second
                    ' block.
                    w_J0052 = myReader!tb1_J0052
                    w_J0054 = myReader!tb1_J0054
                    w_J0055 = myReader!tb1_J0055
                    w_J0056 = myReader!tb1_J0056
                    w_J0057 = myReader!tb1_J0057
                    ' Fourth block inputs: J0071 minus J0075 gives J0078, and J0072 is taken as
                    ' the J0079 charge.
                    w_J0071 = myReader!tb1_J0071
                    w_J0072 = myReader!tb1_J0072
                    w_J0075 = myReader!tb1_J0075
                    w_J0076 = myReader!tb1_J0076

                    '点数当り単価取得
                    w_J0005 = Refer2("JISY08KF712", "J3508", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")
                    ' The third price pair comes from J3508/J3509 and is summed into J0121/J0122.
                    w_J0006 = Refer2("JISY08KF712", "J3509", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")

                    'チェック項目取得
                    w_J0091 = myReader!tb1_J0091
                    ' Fifth block inputs, used like the fourth.
                    w_J0092 = myReader!tb1_J0092
                    w_J0095 = myReader!tb1_J0095
                    w_J0096 = myReader!tb1_J0096

                    '点数当り単価取得
                    w_J0007 = Refer2("JISY08KF712", "J4508", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")

                    ' The fourth price pair comes from J4508/J4509 and is also summed into
                    ' J0121/J0122.
                    w_J0008 = Refer2("JISY08KF712", "J4509", "NENDO = '" & myReader!tb1_NENDO & "'" _
                                                            & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                                            & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                                            & " And " & "KBN" & " = '" & w_kbn & "'", "")

                    'チェック項目取得
                    w_J0111 = myReader!tb1_J0111
                    ' Sixth block inputs, used like the fourth.
                    w_J0112 = myReader!tb1_J0112
                    w_J0115 = myReader!tb1_J0115
                    w_J0116 = myReader!tb1_J0116

                    ' Seventh and eighth block inputs. J0134 is subtracted from the J0139 charge
                    ' and J0147 is added to J0149.
                    w_J0131 = myReader!tb1_J0131
                    w_J0132 = myReader!tb1_J0132
                    w_J0134 = myReader!tb1_J0134
                    w_J0135 = myReader!tb1_J0135
                    w_J0136 = myReader!tb1_J0136
                    w_J0141 = myReader!tb1_J0141
                    w_J0142 = myReader!tb1_J0142
                    w_J0145 = myReader!tb1_J0145
                    w_J0146 = myReader!tb1_J0146
                    w_J0147 = myReader!tb1_J0147

                    ' Ninth and tenth block inputs. J0177 is added to the J0179 charge, while the
                    ' ninth charge uses only J0168 and the rate.
                    w_J0161 = myReader!tb1_J0161
                    w_J0162 = myReader!tb1_J0162
                    w_J0165 = myReader!tb1_J0165
                    w_J0166 = myReader!tb1_J0166
                    w_J0171 = myReader!tb1_J0171
                    w_J0172 = myReader!tb1_J0172
                    w_J0175 = myReader!tb1_J0175
                    w_J0176 = myReader!tb1_J0176
                    w_J0177 = myReader!tb1_J0177

                    '基礎率取得
                    w_R1 = DecimalRounder.Round(Refer2("基礎率", "率", "年度 = '" & w_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    'チェック項目計算
                    If myReader!tb1_入力フラグ01 = 0 Then
                        ' When 入力フラグ01 is 0, both values are recomputed from the inputs. Example:
                        ' J0011 = 1000 and J0015 = 200 give J0018 = 800, and J0012 = 300 and J0017
                        ' = 50 give J0019 = 350.
                        w_J0018 = w_J0011 - w_J0015
                        w_J0019 = w_J0012 + w_J0017
                    Else
                        ' Any non-zero flag keeps the stored, manually entered pair unchanged
                        ' instead of recomputing it. The same rule holds for all ten flags.
                        w_J0018 = myReader!tb1_J0018
                        ' Reading J0018 and J0019 back means a manual pair survives every rerun
                        ' while its flag stays non-zero. This UPDATE writes the pair back but
                        ' never writes the flags.
                        w_J0019 = myReader!tb1_J0019
                    End If

                    ' Flags 02 and 03 charge 7/10 of the net amount. For example, J0038 = 1234
                    ' gives 863.8, which is rounded to whole units by DecimalRounder mode 1. Then
                    ' J0034 is subtracted and J0037 added.
                    If myReader!tb1_入力フラグ02 = 0 Then
                        ' The difference subtracts only J0035, and J0032 and J0036 are left to the
                        ' J0033 column. Example: J0031 = 1500 and J0035 = 500 give J0038 = 1000.
                        w_J0038 = w_J0031 - w_J0035
                        ' Only the 7/10 share passes through DecimalRounder. J0034 and J0037 are
                        ' used as read, so a fraction in either of them carries into J0039.
                        w_J0039 = DecimalRounder.Round(w_J0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - w_J0034 + w_J0037
                    Else
                        ' A manual row keeps both stored values, and these are what J0061/J0062
                        ' then sum.
                        w_J0038 = myReader!tb1_J0038
                        w_J0039 = myReader!tb1_J0039
                    End If

                    If myReader!tb1_入力フラグ03 = 0 Then
                        ' The third block repeats the second block's rule on J0051 to J0059. The
                        ' two formulas are written separately, so each must be edited on its own.
                        w_J0058 = w_J0051 - w_J0055
                        ' Example: J0058 = 1000 gives 700, and with J0054 = 50 and J0057 = 10 the
                        ' charge is 660.
                        w_J0059 = DecimalRounder.Round(w_J0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - w_J0054 + w_J0057
                    Else
                        w_J0058 = myReader!tb1_J0058
                        ' In a manual third block the stored J0058/J0059 are kept, and they feed
                        ' J0061/J0062 just like computed values.
                        w_J0059 = myReader!tb1_J0059
                    End If

                    ' This must come after flags 01 to 03 are resolved, because it sums whichever
                    ' values, computed or manual, were chosen. It also adds the looked-up prices
                    ' w_J0001 to w_J0004. For example, 100 + 5 + 200 + 7 + 300 gives 612.
                    w_J0061 = w_J0018 + w_J0001 + w_J0038 + w_J0003 + w_J0058
                    ' Example: J0019 = 350, J0002 = 4, J0039 = 660, J0004 = 6 and J0059 = 700 give
                    ' J0062 = 1720.
                    w_J0062 = w_J0019 + w_J0002 + w_J0039 + w_J0004 + w_J0059

                    If myReader!tb1_入力フラグ04 = 0 Then
                        ' Unlike the 7/10 groups, this charge is J0072 copied as is, with no rate
                        ' applied and nothing added.
                        w_J0078 = w_J0071 - w_J0075
                        ' Example: J0071 = 500 and J0075 = 100 give J0078 = 400, and J0072 = 80
                        ' gives J0079 = 80.
                        w_J0079 = w_J0072
                    Else
                        ' A manual fourth block keeps the stored J0078/J0079. The copy from J0072
                        ' happens only when the flag is 0.
                        w_J0078 = myReader!tb1_J0078
                        w_J0079 = myReader!tb1_J0079
                    End If

                    If myReader!tb1_入力フラグ05 = 0 Then
                        ' Same rule as flag 04, applied to the J0091 block.
                        w_J0098 = w_J0091 - w_J0095
                        w_J0099 = w_J0092
                    Else
                        w_J0098 = myReader!tb1_J0098
                        ' A manual fifth block keeps the stored J0098/J0099.
                        w_J0099 = myReader!tb1_J0099
                    End If

                    If myReader!tb1_入力フラグ06 = 0 Then
                        ' Same rule as flag 04, applied to the J0111 block.
                        w_J0118 = w_J0111 - w_J0115
                        w_J0119 = w_J0112
                    Else
                        ' A manual sixth block keeps the stored J0118/J0119 as they are.
                        w_J0118 = myReader!tb1_J0118
                        w_J0119 = myReader!tb1_J0119
                    End If

                    ' This must follow flags 04 to 06, and it adds the prices w_J0005 to w_J0008
                    ' in the same interleaved order as J0061.
                    w_J0121 = w_J0078 + w_J0005 + w_J0098 + w_J0007 + w_J0118
                    ' The second value of each price pair goes into the charge subtotal and the
                    ' first into the net subtotal, as for J0061/J0062.
                    w_J0122 = w_J0079 + w_J0006 + w_J0099 + w_J0008 + w_J0119

                    If myReader!tb1_入力フラグ07 = 0 Then
                        ' The 7/10 share and the base-rate share are both taken of this
                        ' difference. Example: J0131 = 1200 and J0135 = 200 give J0138 = 1000.
                        w_J0138 = w_J0131 - w_J0135
                        ' The 7/10 share and the base-rate share are rounded separately and then
                        ' combined. w_R1 was already rounded to 8 decimals when it was read. For
                        ' example, J0138 = 1000 and w_R1 = 0.05 give 700 - J0134 + 50.
                        w_J0139 = DecimalRounder.Round(w_J0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - w_J0134 + DecimalRounder.Round(w_J0138 * w_R1, 0, enmRoundType.ROUND_DOWN)
                    Else
                        ' A manual seventh block keeps both stored values and ignores w_R1, so a
                        ' change in the 基礎率 rate does not reach this pair while the flag is set.
                        w_J0138 = myReader!tb1_J0138
                        w_J0139 = myReader!tb1_J0139
                    End If

                    If myReader!tb1_入力フラグ08 = 0 Then
                        ' Like flag 01, this block is a plain difference and sum with no rate.
                        ' Example: J0141 = 600 and J0145 = 100 give 500, and J0142 = 90 and J0147
                        ' = 10 give 100.
                        w_J0148 = w_J0141 - w_J0145
                        w_J0149 = w_J0142 + w_J0147
                    Else
                        w_J0148 = myReader!tb1_J0148
                        ' A manual eighth block keeps the stored J0148/J0149.
                        w_J0149 = myReader!tb1_J0149
                    End If

                    ' This must follow flags 07 and 08. It has no looked-up price term, unlike
                    ' J0061 and J0121.
                    w_J0151 = w_J0138 + w_J0148
                    ' Example: J0139 = 710 and J0149 = 100 give J0152 = 810.
                    w_J0152 = w_J0139 + w_J0149

                    If myReader!tb1_入力フラグ09 = 0 Then
                        ' Example: J0161 = 1100 and J0165 = 100 give J0168 = 1000.
                        w_J0168 = w_J0161 - w_J0165
                        ' Here the rate is combined first and rounded once, so the result can
                        ' differ by a unit from the two-rounding form used for J0139. For example,
                        ' 1000 * (0.7 + 0.05) gives 750. The literal 0.7 is a Double, so this
                        ' product is evaluated as Double before rounding.
                        w_J0169 = DecimalRounder.Round(w_J0168 * (0.7 + w_R1), 0, enmRoundType.ROUND_DOWN)
                    Else
                        ' A manual ninth block likewise keeps its stored pair, so the base rate
                        ' affects it only while 入力フラグ09 is 0.
                        w_J0168 = myReader!tb1_J0168
                        w_J0169 = myReader!tb1_J0169
                    End If

                    If myReader!tb1_入力フラグ10 = 0 Then
                        ' Same form as flag 08. Example: J0171 = 400 and J0175 = 50 give 350, and
                        ' J0172 = 100 and J0177 = 20 give 120.
                        w_J0178 = w_J0171 - w_J0175
                        w_J0179 = w_J0172 + w_J0177
                    Else
                        w_J0178 = myReader!tb1_J0178
                        ' A manual tenth block keeps the stored J0178/J0179.
                        w_J0179 = myReader!tb1_J0179
                    End If

                    ' This must follow flags 09 and 10.
                    w_J0181 = w_J0168 + w_J0178
                    ' Example: J0169 = 750 and J0179 = 120 give J0182 = 870.
                    w_J0182 = w_J0169 + w_J0179

                    ' The grand totals sum the four group subtotals. Any change to a subtotal
                    ' formula above flows into J0191/J0192 and into the J0193 ratio.
                    w_J0191 = w_J0061 + w_J0121 + w_J0151 + w_J0181
                    ' Example: charge subtotals 1720, 300, 810 and 870 give J0192 = 3700.
                    w_J0192 = w_J0062 + w_J0122 + w_J0152 + w_J0182

                    '更新
                    strsql = "UPDATE JISY08K7 SET "
                    ' The J0001 column receives the base rate w_R1, not the price variable
                    ' w_J0001. That price is written to J0028.
                    strsql += " J0001 =  " & w_R1
                    ' In VB the & operator binds more loosely than -, so the whole difference is
                    ' computed before it is appended as text. For example, 500 - 100 - 50 - 30
                    ' appends 320. Columns of this form, and the looked-up columns, are rewritten
                    ' on every run whatever the input flags say. The flags guard only the computed
                    ' pairs.
                    strsql += ",J0013 =  " & w_J0011 - w_J0012 - w_J0015 - w_J0016
                    ' J0018/J0019 are written with the values chosen above, so a manual row writes
                    ' its own stored pair back unchanged.
                    strsql += ",J0018 =  " & w_J0018
                    strsql += ",J0019 =  " & w_J0019
                    ' The JISY08KF712 lookups for the stored columns are run again for each row at
                    ' update time. They use the same key as the price lookups above.
                    strsql += ",J0021 =  " & Refer2("JISY08KF712",
                                        "J1501",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    ' Refer2 is called again for each copied column, so one row runs many separate
                    ' JISY08KF712 lookups with the same key. Each result is appended as text with
                    ' no quotes, so it must print as a numeric literal for the UPDATE to parse.
                    strsql += ",J0022 =  " & Refer2("JISY08KF712",
                                        "J1502",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0023 =  " & Refer2("JISY08KF712",
                                        "J1503",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    ' J0024 takes J1311 rather than a 150x column, so J0025 to J0027 take J1504 to
                    ' J1506.
                    strsql += ",J0024 =  " & Refer2("JISY08KF712",
                                        "J1311",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0025 =  " & Refer2("JISY08KF712",
                                        "J1504",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0026 =  " & Refer2("JISY08KF712",
                                        "J1505",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0027 =  " & Refer2("JISY08KF712",
                                        "J1506",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    ' These store the same prices that were added into J0061/J0062, so the stored
                    ' columns and the subtotal stay consistent within one run.
                    strsql += ",J0028 =  " & w_J0001
                    strsql += ",J0029 =  " & w_J0002
                    ' J0033 subtracts all four inputs J0031, J0032, J0035 and J0036, whereas J0038
                    ' subtracts only J0035. Like J0013, it is recomputed on every run whatever
                    ' 入力フラグ02 says.
                    strsql += ",J0033 =  " & w_J0031 - w_J0032 - w_J0035 - w_J0036
                    strsql += ",J0038 =  " & w_J0038
                    strsql += ",J0039 =  " & w_J0039
                    ' J0041 to J0047 follow the first group's pattern with the J25xx columns, and
                    ' J0044 takes J2311.
                    strsql += ",J0041 =  " & Refer2("JISY08KF712",
                                        "J2501",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0042 =  " & Refer2("JISY08KF712",
                                        "J2502",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0043 =  " & Refer2("JISY08KF712",
                                        "J2503",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0044 =  " & Refer2("JISY08KF712",
                                        "J2311",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0045 =  " & Refer2("JISY08KF712",
                                        "J2504",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0046 =  " & Refer2("JISY08KF712",
                                        "J2505",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0047 =  " & Refer2("JISY08KF712",
                                        "J2506",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    ' The second price pair is stored next to its group, as J0028/J0029 are for
                    ' the first.
                    strsql += ",J0048 =  " & w_J0003
                    strsql += ",J0049 =  " & w_J0004
                    ' Like J0033, this subtracts all four inputs of the third block.
                    strsql += ",J0053 =  " & w_J0051 - w_J0052 - w_J0055 - w_J0056
                    strsql += ",J0058 =  " & w_J0058
                    strsql += ",J0059 =  " & w_J0059
                    ' No flag guards the subtotals, so they are rewritten from whatever pairs were
                    ' chosen on this run. A direct edit to J0061 or J0062 is undone by the next
                    ' run.
                    strsql += ",J0061 =  " & w_J0061
                    strsql += ",J0062 =  " & w_J0062
                    ' J0063 and J0123 are selected but not used in any calculation, and they are
                    ' always reset to 0 here.
                    strsql += ",J0063 =  " & 0
                    ' Here J0072 is both the fourth block's charge and one of the four values
                    ' subtracted.
                    strsql += ",J0073 =  " & w_J0071 - w_J0072 - w_J0075 - w_J0076
                    strsql += ",J0078 =  " & w_J0078
                    strsql += ",J0079 =  " & w_J0079
                    ' The third and fourth groups copy five lookup columns each (x501 to x505),
                    ' writing J0081 to J0083, J0085 and J0086 here. Unlike the first two groups,
                    ' they take no x506 or x311 column.
                    strsql += ",J0081 =  " & Refer2("JISY08KF712",
                                        "J3501",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0082 =  " & Refer2("JISY08KF712",
                                        "J3502",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0083 =  " & Refer2("JISY08KF712",
                                        "J3503",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0085 =  " & Refer2("JISY08KF712",
                                        "J3504",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0086 =  " & Refer2("JISY08KF712",
                                        "J3505",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    ' The third price pair is the first of the two pairs summed into J0121/J0122.
                    strsql += ",J0088 =  " & w_J0005
                    strsql += ",J0089 =  " & w_J0006
                    ' This is the fifth block's four-input difference, and J0092 is also the fifth
                    ' charge.
                    strsql += ",J0093 =  " & w_J0091 - w_J0092 - w_J0095 - w_J0096
                    strsql += ",J0098 =  " & w_J0098
                    strsql += ",J0099 =  " & w_J0099
                    ' J0101 to J0106 mirror J0081 to J0086 with the J45xx columns.
                    strsql += ",J0101 =  " & Refer2("JISY08KF712",
                                        "J4501",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0102 =  " & Refer2("JISY08KF712",
                                        "J4502",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0103 =  " & Refer2("JISY08KF712",
                                        "J4503",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0105 =  " & Refer2("JISY08KF712",
                                        "J4504",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    strsql += ",J0106 =  " & Refer2("JISY08KF712",
                                        "J4505",
                                        "NENDO = '" & myReader!tb1_NENDO & "'" _
                                        & " And " & "TCD" & " = " & myReader!tb1_TCD _
                                        & " And " & "HCD" & " = " & myReader!tb1_HCD _
                                        & " And " & "KBN" & " = '" & w_kbn & "'",
                                        "")
                    ' The fourth price pair is stored beside the fourth group's copied columns.
                    strsql += ",J0108 =  " & w_J0007
                    strsql += ",J0109 =  " & w_J0008
                    ' This is the sixth block's four-input difference, in the same form as J0073
                    ' and J0093.
                    strsql += ",J0113 =  " & w_J0111 - w_J0112 - w_J0115 - w_J0116
                    strsql += ",J0118 =  " & w_J0118
                    strsql += ",J0119 =  " & w_J0119
                    ' The second subtotal pair is recomputed on every run, like J0061/J0062.
                    strsql += ",J0121 =  " & w_J0121
                    strsql += ",J0122 =  " & w_J0122
                    strsql += ",J0123 =  " & 0
                    ' J0133 and J0143 are the four-input differences of the seventh and eighth
                    ' blocks.
                    strsql += ",J0133 =  " & w_J0131 - w_J0132 - w_J0135 - w_J0136
                    strsql += ",J0138 =  " & w_J0138
                    strsql += ",J0139 =  " & w_J0139
                    strsql += ",J0143 =  " & w_J0141 - w_J0142 - w_J0145 - w_J0146
                    strsql += ",J0148 =  " & w_J0148
                    strsql += ",J0149 =  " & w_J0149
                    strsql += ",J0151 =  " & w_J0151
                    strsql += ",J0152 =  " & w_J0152
                    ' J0163 and J0173 are the four-input differences of the ninth and tenth
                    ' blocks.
                    strsql += ",J0163 =  " & w_J0161 - w_J0162 - w_J0165 - w_J0166
                    strsql += ",J0168 =  " & w_J0168
                    strsql += ",J0169 =  " & w_J0169
                    strsql += ",J0173 =  " & w_J0171 - w_J0172 - w_J0175 - w_J0176
                    strsql += ",J0178 =  " & w_J0178
                    strsql += ",J0179 =  " & w_J0179
                    ' The fourth subtotal pair, like the others, has no flag and is always
                    ' rewritten.
                    strsql += ",J0181 =  " & w_J0181
                    strsql += ",J0182 =  " & w_J0182
                    ' J0191, J0192 and the J0193 ratio all come from the same in-memory totals of
                    ' this row. J0193 is the charge total divided by the net total.
                    strsql += ",J0191 =  " & w_J0191
                    strsql += ",J0192 =  " & w_J0192
                    ' A zero J0191 stores 0 instead of dividing, because Decimal division by zero
                    ' throws. For example, J0192 = 700 and J0191 = 1000 give 0.7, rounded to 8
                    ' decimals with mode 0.
                    strsql += ",J0193 =  " & If(w_J0191 = 0, 0, DecimalRounder.Round(w_J0192 / w_J0191, 8, enmRoundType.ROUND_OFF))

                    ' Each UPDATE touches exactly the row just read, keyed by PKSEQ. Rows are
                    ' written one at a time as the reader advances.
                    strsql += " where PKSEQ = " & myReader!tb1_PKSEQ & ";"

                    ' The UPDATE for this row runs before the next Read. An exception here ends
                    ' the loop at this row, and rows updated before it are not revisited by this
                    ' method.
                    _database.ExecuteSql(strsql)

                End While
            End If

            ' This is reached only after every row has been read and updated. An error on any row
            ' leaves the method through the Catch block instead.
            rtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException for the caller.
            Throw New Exception("J070112更 " & ex.Message, ex)
        Finally
            ' Disposal runs on both the normal and the exception path and closes the reader opened
            ' by ExecuteSql2.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' Only True can reach this line, because every failure rethrows from the Catch block.
        Return rtn

    End Function

End Class
