' Recalculates the derived amount columns of table JISY0912 in place, row by row, for the current
' FiscalYear and PrefectureNumber. A single SELECT picks the target rows. For each row the method
' reads the input amounts, adds paired lookups from JISY09F22 and JISY09F22B through Refer2, and
' fetches a rate from 基礎率. It then chains these through several subtotals into grand totals and a
' ratio. Each row's results go back with its own UPDATE keyed on PKSEQ, issued before the next row
' is read. The method relies on class state set elsewhere (FiscalYear, PrefectureNumber,
' InsurerNumber, _database, _common). Option Strict Off is what allows the untyped reader values
' to be assigned straight to Decimal and Date locals.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '
    '   重度市町用ワークの更新処理
    '
    '　　機能：J0812ワークに1前年度の各集計項目の金額を抽出合計する
    Public Function J08021更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it tries to dispose it.
        Dim RS As OdbcDataReader = Nothing
        ' The result stays False until every selected row has been updated; failures leave by the
        ' rethrow in the Catch block, not by returning False.
        J08021更 = False
        Dim strSql As String

        ' Each selected column gets a tb1_ alias, and the loop reads values only by these aliases,
        ' so a rename here must be mirrored in every RS.Item call. Many of the selected columns
        ' are the same ones the UPDATE below overwrites.
        strSql = "select "
        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
        strSql = strSql & ",tb1.J0001 as tb1_J0001"
        strSql = strSql & ",tb1.J0011 as tb1_J0011"
        strSql = strSql & ",tb1.J0012 as tb1_J0012"
        strSql = strSql & ",tb1.J0013 as tb1_J0013"
        strSql = strSql & ",tb1.J0015 as tb1_J0015"
        strSql = strSql & ",tb1.J0016 as tb1_J0016"
        strSql = strSql & ",tb1.J0017 as tb1_J0017"
        strSql = strSql & ",tb1.J0018 as tb1_J0018"
        strSql = strSql & ",tb1.J0019 as tb1_J0019"
        strSql = strSql & ",tb1.J0021 as tb1_J0021"
        strSql = strSql & ",tb1.J0022 as tb1_J0022"
        strSql = strSql & ",tb1.J0023 as tb1_J0023"
        strSql = strSql & ",tb1.J0025 as tb1_J0025"
        strSql = strSql & ",tb1.J0026 as tb1_J0026"
        strSql = strSql & ",tb1.J0027 as tb1_J0027"
        strSql = strSql & ",tb1.J0028 as tb1_J0028"
        strSql = strSql & ",tb1.J0029 as tb1_J0029"
        strSql = strSql & ",tb1.J0031 as tb1_J0031"
        strSql = strSql & ",tb1.J0032 as tb1_J0032"
        strSql = strSql & ",tb1.J0033 as tb1_J0033"
        strSql = strSql & ",tb1.J0035 as tb1_J0035"
        strSql = strSql & ",tb1.J0036 as tb1_J0036"
        strSql = strSql & ",tb1.J0037 as tb1_J0037"
        strSql = strSql & ",tb1.J0038 as tb1_J0038"
        strSql = strSql & ",tb1.J0039 as tb1_J0039"
        strSql = strSql & ",tb1.J0041 as tb1_J0041"
        strSql = strSql & ",tb1.J0042 as tb1_J0042"
        strSql = strSql & ",tb1.J0043 as tb1_J0043"
        strSql = strSql & ",tb1.J0045 as tb1_J0045"
        strSql = strSql & ",tb1.J0046 as tb1_J0046"
        strSql = strSql & ",tb1.J0047 as tb1_J0047"
        strSql = strSql & ",tb1.J0048 as tb1_J0048"
        strSql = strSql & ",tb1.J0049 as tb1_J0049"
        strSql = strSql & ",tb1.J0051 as tb1_J0051"
        strSql = strSql & ",tb1.J0052 as tb1_J0052"
        strSql = strSql & ",tb1.J0053 as tb1_J0053"
        strSql = strSql & ",tb1.J0055 as tb1_J0055"
        strSql = strSql & ",tb1.J0056 as tb1_J0056"
        strSql = strSql & ",tb1.J0057 as tb1_J0057"
        strSql = strSql & ",tb1.J0058 as tb1_J0058"
        strSql = strSql & ",tb1.J0059 as tb1_J0059"
        strSql = strSql & ",tb1.J0061 as tb1_J0061"
        strSql = strSql & ",tb1.J0062 as tb1_J0062"
        strSql = strSql & ",tb1.J0071 as tb1_J0071"
        strSql = strSql & ",tb1.J0072 as tb1_J0072"
        strSql = strSql & ",tb1.J0073 as tb1_J0073"
        strSql = strSql & ",tb1.J0075 as tb1_J0075"
        strSql = strSql & ",tb1.J0076 as tb1_J0076"
        strSql = strSql & ",tb1.J0078 as tb1_J0078"
        strSql = strSql & ",tb1.J0079 as tb1_J0079"
        strSql = strSql & ",tb1.J0081 as tb1_J0081"
        strSql = strSql & ",tb1.J0082 as tb1_J0082"
        strSql = strSql & ",tb1.J0083 as tb1_J0083"
        strSql = strSql & ",tb1.J0085 as tb1_J0085"
        strSql = strSql & ",tb1.J0086 as tb1_J0086"
        strSql = strSql & ",tb1.J0088 as tb1_J0088"
        strSql = strSql & ",tb1.J0089 as tb1_J0089"
        strSql = strSql & ",tb1.J0091 as tb1_J0091"
        strSql = strSql & ",tb1.J0092 as tb1_J0092"
        strSql = strSql & ",tb1.J0093 as tb1_J0093"
        strSql = strSql & ",tb1.J0095 as tb1_J0095"
        strSql = strSql & ",tb1.J0096 as tb1_J0096"
        strSql = strSql & ",tb1.J0098 as tb1_J0098"
        strSql = strSql & ",tb1.J0099 as tb1_J0099"
        strSql = strSql & ",tb1.J0101 as tb1_J0101"
        strSql = strSql & ",tb1.J0102 as tb1_J0102"
        strSql = strSql & ",tb1.J0103 as tb1_J0103"
        strSql = strSql & ",tb1.J0105 as tb1_J0105"
        strSql = strSql & ",tb1.J0106 as tb1_J0106"
        strSql = strSql & ",tb1.J0108 as tb1_J0108"
        strSql = strSql & ",tb1.J0109 as tb1_J0109"
        strSql = strSql & ",tb1.J0111 as tb1_J0111"
        strSql = strSql & ",tb1.J0112 as tb1_J0112"
        strSql = strSql & ",tb1.J0113 as tb1_J0113"
        strSql = strSql & ",tb1.J0115 as tb1_J0115"
        strSql = strSql & ",tb1.J0116 as tb1_J0116"
        strSql = strSql & ",tb1.J0118 as tb1_J0118"
        strSql = strSql & ",tb1.J0119 as tb1_J0119"
        strSql = strSql & ",tb1.J0121 as tb1_J0121"
        strSql = strSql & ",tb1.J0122 as tb1_J0122"
        strSql = strSql & ",tb1.J0131 as tb1_J0131"
        strSql = strSql & ",tb1.J0132 as tb1_J0132"
        strSql = strSql & ",tb1.J0133 as tb1_J0133"
        strSql = strSql & ",tb1.J0135 as tb1_J0135"
        strSql = strSql & ",tb1.J0136 as tb1_J0136"
        strSql = strSql & ",tb1.J0137 as tb1_J0137"
        strSql = strSql & ",tb1.J0138 as tb1_J0138"
        strSql = strSql & ",tb1.J0139 as tb1_J0139"
        strSql = strSql & ",tb1.J0141 as tb1_J0141"
        strSql = strSql & ",tb1.J0142 as tb1_J0142"
        strSql = strSql & ",tb1.J0143 as tb1_J0143"
        strSql = strSql & ",tb1.J0145 as tb1_J0145"
        strSql = strSql & ",tb1.J0146 as tb1_J0146"
        strSql = strSql & ",tb1.J0147 as tb1_J0147"
        strSql = strSql & ",tb1.J0148 as tb1_J0148"
        strSql = strSql & ",tb1.J0149 as tb1_J0149"
        strSql = strSql & ",tb1.J0151 as tb1_J0151"
        strSql = strSql & ",tb1.J0152 as tb1_J0152"
        strSql = strSql & ",tb1.J0161 as tb1_J0161"
        strSql = strSql & ",tb1.J0162 as tb1_J0162"
        strSql = strSql & ",tb1.J0163 as tb1_J0163"
        strSql = strSql & ",tb1.J0165 as tb1_J0165"
        strSql = strSql & ",tb1.J0166 as tb1_J0166"
        strSql = strSql & ",tb1.J0167 as tb1_J0167"
        strSql = strSql & ",tb1.J0168 as tb1_J0168"
        strSql = strSql & ",tb1.J0169 as tb1_J0169"
        strSql = strSql & ",tb1.J0171 as tb1_J0171"
        strSql = strSql & ",tb1.J0172 as tb1_J0172"
        strSql = strSql & ",tb1.J0173 as tb1_J0173"
        strSql = strSql & ",tb1.J0175 as tb1_J0175"
        strSql = strSql & ",tb1.J0176 as tb1_J0176"
        strSql = strSql & ",tb1.J0177 as tb1_J0177"
        strSql = strSql & ",tb1.J0178 as tb1_J0178"
        strSql = strSql & ",tb1.J0179 as tb1_J0179"
        strSql = strSql & ",tb1.J0181 as tb1_J0181"
        strSql = strSql & ",tb1.J0182 as tb1_J0182"
        strSql = strSql & ",tb1.J0191 as tb1_J0191"
        strSql = strSql & ",tb1.J0192 as tb1_J0192"
        strSql = strSql & ",tb1.J0193 as tb1_J0193"
        strSql = strSql & " from JISY0912 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        ' gikbn1 chooses the mode. With 0, only rows whose HCD equals InsurerNumber qualify. With
        ' 1, rows qualify when their own TCD and HCD row in 保険者マスタ has SEL = 1, whatever
        ' InsurerNumber is. Any other gikbn1 makes both branches false, so nothing is updated. The
        ' inclusive HCD range 300 to 887 applies in both modes. The scalar subquery must return at
        ' most one 保険者マスタ row per TCD/HCD pair.
        strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "' " &
                          " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                          " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " &
                          " and  tb1.HCD between 300 and 887 "

        ' Everything from the query to the last UPDATE sits inside this Try, so any failure,
        ' whether in SQL, a lookup or a conversion, is reported with the method name attached.
        Try

            ' ExecuteSql2 returns an OdbcDataReader that stays open for the whole loop, while
            ' further queries run through Refer2 and ExecuteSql.
            RS = _database.ExecuteSql2(strSql)

            ' With no matching rows the loop is skipped and the method still returns True, having
            ' changed nothing.
            If RS.HasRows = True Then

                ' Read advances to the next row and returns False after the last one, which ends
                ' the loop. The body therefore runs once per selected row.
                Do Until RS.Read <> True

                    '前年度計ワーク（明細）の入力項目：1
                    Dim rsTBL01年度 As Date = RS.Item("tb1_NENDO")

                    '前年度計ワーク（明細）の入力項目：2
                    Dim rsTBL01J0011 As Decimal = RS.Item("tb1_J0011")
                    ' Under Option Strict Off a NULL in any of these columns arrives as DBNull,
                    ' and the implicit Decimal conversion throws InvalidCastException. That aborts
                    ' the run through the Catch block. It does not count the value as zero.
                    Dim rsTBL01J0012 As Decimal = RS.Item("tb1_J0012")
                    Dim rsTBL01J0015 As Decimal = RS.Item("tb1_J0015")
                    Dim rsTBL01J0016 As Decimal = RS.Item("tb1_J0016")
                    Dim rsTBL01J0017 As Decimal = RS.Item("tb1_J0017")
                    ' Each lookup sums the same output column from JISY09F22 and JISY09F22B for
                    ' the current row's NENDO, TCD and HCD, so both tables feed one figure. 年齢算入分
                    ' combines J1508 from both tables. It is reused in NNNNJ0061 and also stored
                    ' as J0028.
                    Dim 年齢算入分 As Decimal = Refer2("JISY09F22", "J1508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                 Refer2("JISY09F22B", "J1508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    ' 年齢非算入分 is the J1509 pair. It feeds NNNNJ0062 and is stored as J0029.
                    Dim 年齢非算入分 As Decimal = Refer2("JISY09F22", "J1509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                 Refer2("JISY09F22B", "J1509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    '前年度計ワーク（明細）の入力項目：3
                    Dim rsTBL01J0031 As Decimal = RS.Item("tb1_J0031")
                    ' These columns form the second input group. Its J0031 − J0035 difference and
                    ' the 80% figure built from it enter both halves of the general subtotal.
                    Dim rsTBL01J0032 As Decimal = RS.Item("tb1_J0032")
                    Dim rsTBL01J0035 As Decimal = RS.Item("tb1_J0035")
                    Dim rsTBL01J0036 As Decimal = RS.Item("tb1_J0036")
                    Dim rsTBL01J0037 As Decimal = RS.Item("tb1_J0037")
                    ' The J2508 pair feeds NNNNJ0061 and is stored as J0048. The J2509 pair below
                    ' feeds NNNNJ0062 and is stored as J0049.
                    Dim 同算入分一般 As Decimal = Refer2("JISY09F22", "J2508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                  Refer2("JISY09F22B", "J2508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim 同非算入分一般 As Decimal = Refer2("JISY09F22", "J2509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                  Refer2("JISY09F22B", "J2509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    '前年度計ワーク（明細）の入力項目：4
                    Dim rsTBL01J0051 As Decimal = RS.Item("tb1_J0051")
                    ' Fourth input group, handled exactly like the second: a J0051 − J0055
                    ' difference plus an 80% figure built on J0057.
                    Dim rsTBL01J0052 As Decimal = RS.Item("tb1_J0052")
                    Dim rsTBL01J0055 As Decimal = RS.Item("tb1_J0055")
                    Dim rsTBL01J0056 As Decimal = RS.Item("tb1_J0056")
                    Dim rsTBL01J0057 As Decimal = RS.Item("tb1_J0057")
                    '前年度計ワーク（明細）の入力項目：5
                    Dim rsTBL01J0071 As Decimal = RS.Item("tb1_J0071")
                    ' Fifth input group. Unlike the first group, its second subtotal copies J0072
                    ' alone, with nothing added.
                    Dim rsTBL01J0072 As Decimal = RS.Item("tb1_J0072")
                    Dim rsTBL01J0075 As Decimal = RS.Item("tb1_J0075")
                    Dim rsTBL01J0076 As Decimal = RS.Item("tb1_J0076")
                    ' The J3508 and J3509 pairs belong to the facility-side subtotals NNNNJ0121
                    ' and NNNNJ0122, and are stored as J0088 and J0089.
                    Dim 同算入分施設 As Decimal = Refer2("JISY09F22", "J3508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                  Refer2("JISY09F22B", "J3508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim 同非算入分施設 As Decimal = Refer2("JISY09F22", "J3509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                  Refer2("JISY09F22B", "J3509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    '前年度計ワーク（明細）の入力項目：6
                    Dim rsTBL01J0091 As Decimal = RS.Item("tb1_J0091")
                    ' Sixth input group, handled like the fifth: J0091 − J0095, with J0092 copied
                    ' unchanged.
                    Dim rsTBL01J0092 As Decimal = RS.Item("tb1_J0092")
                    Dim rsTBL01J0095 As Decimal = RS.Item("tb1_J0095")
                    Dim rsTBL01J0096 As Decimal = RS.Item("tb1_J0096")
                    ' The J4508 and J4509 pairs also feed the facility-side subtotals, and are
                    ' stored as J0108 and J0109.
                    Dim 外508 As Decimal = Refer2("JISY09F22", "J4508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                           Refer2("JISY09F22B", "J4508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim 外509 As Decimal = Refer2("JISY09F22", "J4509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                            Refer2("JISY09F22B", "J4509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    '前年度計ワーク（明細）の入力項目：8
                    Dim rsTBL01J0111 As Decimal = RS.Item("tb1_J0111")
                    ' Eighth input group, the last one in the facility subtotal, following the
                    ' same difference-and-copy pattern.
                    Dim rsTBL01J0112 As Decimal = RS.Item("tb1_J0112")
                    Dim rsTBL01J0115 As Decimal = RS.Item("tb1_J0115")
                    Dim rsTBL01J0116 As Decimal = RS.Item("tb1_J0116")
                    '前年度計ワーク（明細）の入力項目：9
                    Dim rsTBL01J0131 As Decimal = RS.Item("tb1_J0131")
                    ' Ninth input group. Its difference is the only base to which the rate c is
                    ' applied, with each part rounded on its own (see NNNNJ0139).
                    Dim rsTBL01J0132 As Decimal = RS.Item("tb1_J0132")
                    Dim rsTBL01J0135 As Decimal = RS.Item("tb1_J0135")
                    Dim rsTBL01J0136 As Decimal = RS.Item("tb1_J0136")
                    '前年度計ワーク（明細）の入力項目：10
                    Dim rsTBL01J0141 As Decimal = RS.Item("tb1_J0141")
                    ' Tenth input group. It is combined with the ninth into NNNNJ0151 and
                    ' NNNNJ0152.
                    Dim rsTBL01J0142 As Decimal = RS.Item("tb1_J0142")
                    Dim rsTBL01J0145 As Decimal = RS.Item("tb1_J0145")
                    Dim rsTBL01J0146 As Decimal = RS.Item("tb1_J0146")
                    Dim rsTBL01J0147 As Decimal = RS.Item("tb1_J0147")
                    '前年度計ワーク（明細）の入力項目：12
                    Dim rsTBL01J0161 As Decimal = RS.Item("tb1_J0161")
                    ' Twelfth input group. Its difference is multiplied by 0.8 + c as a single
                    ' factor (see NNNNJ0183).
                    Dim rsTBL01J0162 As Decimal = RS.Item("tb1_J0162")
                    Dim rsTBL01J0165 As Decimal = RS.Item("tb1_J0165")
                    Dim rsTBL01J0166 As Decimal = RS.Item("tb1_J0166")
                    '前年度計ワーク（明細）の入力項目：13
                    Dim rsTBL01J0171 As Decimal = RS.Item("tb1_J0171")
                    ' Thirteenth input group. It is combined with the twelfth into NNNNJ0181 and
                    ' NNNNJ0182.
                    Dim rsTBL01J0172 As Decimal = RS.Item("tb1_J0172")
                    Dim rsTBL01J0175 As Decimal = RS.Item("tb1_J0175")
                    Dim rsTBL01J0176 As Decimal = RS.Item("tb1_J0176")
                    Dim rsTBL01J0177 As Decimal = RS.Item("tb1_J0177")

                    ' The rate for 区分コード 13 is looked up by year and rounded to 8 decimal places.
                    ' It is also written to J0001. The year in this filter is the Date variable
                    ' turned back into text, so it takes the Date's default string form, not the
                    ' raw NENDO text used in the other lookups.
                    Dim c As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & rsTBL01年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Name and target column differ: YYYYJ0013 is stored as J0018, while J0013
                    ' itself gets a four-term difference built in the UPDATE.
                    Dim YYYYJ0013 As Decimal = rsTBL01J0011 - rsTBL01J0015
                    Dim YYYYJ0019 As Decimal = rsTBL01J0012 + rsTBL01J0017
                    ' NNNNJ0033 is J0031 − J0035. KARI4hanarei then takes 80% of it, rounded down,
                    ' and adds J0037. For example, J0031 = 10,000 and J0035 = 1,999 give 8,001.
                    ' That yields 6,400.8, rounded down to 6,400. With J0037 = 500 the result is
                    ' 6,900.
                    Dim NNNNJ0033 As Decimal = rsTBL01J0031 - rsTBL01J0035
                    '障害支援費の金額(4)ハ
                    Dim KARI4hanarei As Decimal = _common.Round(NNNNJ0033 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + rsTBL01J0037
                    ' Same rule for the fourth group. NNNNJ0053 = 1,234 gives 987.2, rounded down
                    ' to 987, and KARI5hanarei is 987 + J0057.
                    Dim NNNNJ0053 As Decimal = rsTBL01J0051 - rsTBL01J0055
                    '障害支援費の金額(5)
                    Dim KARI5hanarei As Decimal = _common.Round(NNNNJ0053 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + rsTBL01J0057
                    ' NNNNJ0061 adds the full differences together with the 算入 lookups. NNNNJ0062
                    ' adds the second-side figures, the 80% figures and the 非算入 lookups. Each pair
                    ' is thus parallel, term by term.
                    Dim NNNNJ0061 As Decimal = YYYYJ0013 + 年齢算入分 + NNNNJ0033 + 同算入分一般 + NNNNJ0053
                    Dim NNNNJ0062 As Decimal = YYYYJ0019 + 年齢非算入分 + KARI4hanarei + 同非算入分一般 + KARI5hanarei
                    ' In the fifth, sixth and eighth groups the second figure is the raw J00x2
                    ' column, with no J00x7 column added.
                    Dim YYYYJ0078 As Decimal = rsTBL01J0071 - rsTBL01J0075
                    Dim YYYYJ0079 As Decimal = rsTBL01J0072
                    Dim YYYYJ0098 As Decimal = rsTBL01J0091 - rsTBL01J0095
                    Dim YYYYJ0099 As Decimal = rsTBL01J0092
                    Dim YYYYJ0118 As Decimal = rsTBL01J0111 - rsTBL01J0115
                    Dim YYYYJ0119 As Decimal = rsTBL01J0112
                    ' The facility subtotals combine the fifth, sixth and eighth group differences
                    ' with the 施設 and 外 lookup pairs, in the same shape as NNNNJ0061 and
                    ' NNNNJ0062.
                    Dim NNNNJ0121 As Decimal = YYYYJ0078 + 同算入分施設 + YYYYJ0098 + 外508 + YYYYJ0118
                    Dim NNNNJ0122 As Decimal = YYYYJ0079 + 同非算入分施設 + YYYYJ0099 + 外509 + YYYYJ0119
                    Dim YYYYJ0133 As Decimal = rsTBL01J0131 - rsTBL01J0135
                    ' The 80% part and the c part are each rounded down separately before being
                    ' added. With YYYYJ0133 = 999 and c = 0.05 this gives 799 + 49 = 848. The
                    ' single-factor form used for NNNNJ0183 would give 849.15, which rounds down
                    ' to 849.
                    Dim NNNNJ0139 As Decimal = _common.Round(YYYYJ0133 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(YYYYJ0133 * c, 0, enmRoundType.ROUND_DOWN)
                    Dim YYYYJ0148 As Decimal = rsTBL01J0141 - rsTBL01J0145
                    Dim YYYYJ0149 As Decimal = rsTBL01J0142 + rsTBL01J0147
                    ' NNNNJ0151 and NNNNJ0152 add the ninth and tenth groups on each side.
                    Dim NNNNJ0151 As Decimal = YYYYJ0133 + YYYYJ0148
                    Dim NNNNJ0152 As Decimal = NNNNJ0139 + YYYYJ0149
                    Dim YYYYJ0163 As Decimal = rsTBL01J0161 - rsTBL01J0165
                    ' Here 0.8 and c are summed into one factor and rounded down once. With
                    ' YYYYJ0163 = 1,000 and c = 0.12345678 the product is 923.45678, giving 923.
                    Dim NNNNJ0183 As Decimal = _common.Round(YYYYJ0163 * (0.8 + c), 0, enmRoundType.ROUND_DOWN)
                    Dim YYYYJ0173 As Decimal = rsTBL01J0171 - rsTBL01J0175
                    Dim YYYYJ0179 As Decimal = rsTBL01J0172 + rsTBL01J0177
                    ' NNNNJ0181 and NNNNJ0182 add the twelfth and thirteenth groups on each side.
                    Dim NNNNJ0181 As Decimal = YYYYJ0163 + YYYYJ0173
                    Dim NNNNJ0182 As Decimal = NNNNJ0183 + YYYYJ0179
                    ' The grand totals add the four subtotals on each side. They are stored as
                    ' J0191 and J0192, and their ratio as J0193.
                    Dim NNNNJ0197 As Decimal = NNNNJ0061 + NNNNJ0121 + NNNNJ0151 + NNNNJ0181
                    Dim N0193 As Decimal = NNNNJ0062 + NNNNJ0122 + NNNNJ0152 + NNNNJ0182

                    'データ更新SQL文の編集
                    strSql = "UPDATE JISY0912 SET "
                    ' Each value is turned into text with VB's default string conversion and
                    ' spliced straight into the statement. The SQL therefore contains exactly the
                    ' text that conversion yields for the current culture.
                    strSql = strSql & " J0001 =  " & c & ""
                    ' The stored J0013 subtracts both J0012 and J0016 from J0011. This differs
                    ' from the two-term YYYYJ0013, which goes to J0018.
                    strSql = strSql & ",J0013 =  " & rsTBL01J0011 - rsTBL01J0012 - rsTBL01J0015 - rsTBL01J0016 & ""
                    strSql = strSql & ",J0018 =  " & YYYYJ0013 & ""
                    strSql = strSql & ",J0019 =  " & YYYYJ0019 & ""
                    ' J0021 through J0027, with no J0024, take the J1501 to J1506 pairs in order.
                    ' Each target costs two Refer2 queries. In all, each row makes 61 Refer2
                    ' calls, 17 before this statement and 44 within it, plus one UPDATE.
                    strSql = strSql & ",J0021 =  " & Refer2("JISY09F22", "J1501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J1501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0022 =  " & Refer2("JISY09F22", "J1502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J1502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0023 =  " & Refer2("JISY09F22", "J1503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J1503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0025 =  " & Refer2("JISY09F22", "J1504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J1504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0026 =  " & Refer2("JISY09F22", "J1505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J1505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0027 =  " & Refer2("JISY09F22", "J1506", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J1506", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    ' These reuse the sums already computed above. The stored columns therefore
                    ' always match the values that went into NNNNJ0061 and NNNNJ0062.
                    strSql = strSql & ",J0028 =  " & 年齢算入分 & ""
                    strSql = strSql & ",J0029 =  " & 年齢非算入分 & ""
                    ' This group's J0033, J0038 and J0039 follow the same three-column pattern as
                    ' J0013, J0018 and J0019, but J0039 holds the 80% figure KARI4hanarei.
                    strSql = strSql & ",J0033 =  " & rsTBL01J0031 - rsTBL01J0032 - rsTBL01J0035 - rsTBL01J0036 & ""
                    strSql = strSql & ",J0038 =  " & NNNNJ0033 & ""
                    strSql = strSql & ",J0039 =  " & KARI4hanarei & ""
                    ' J0041 through J0047, with no J0044, take the J2501 to J2506 pairs, mirroring
                    ' the J0021 block.
                    strSql = strSql & ",J0041 =  " & Refer2("JISY09F22", "J2501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J2501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0042 =  " & Refer2("JISY09F22", "J2502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J2502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0043 =  " & Refer2("JISY09F22", "J2503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J2503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0045 =  " & Refer2("JISY09F22", "J2504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J2504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0046 =  " & Refer2("JISY09F22", "J2505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J2505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0047 =  " & Refer2("JISY09F22", "J2506", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J2506", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    ' The stored 同 values are the same amounts added into the general subtotals.
                    strSql = strSql & ",J0048 =  " & 同算入分一般 & ""
                    strSql = strSql & ",J0049 =  " & 同非算入分一般 & ""
                    ' The fourth group writes J0053, J0058 and J0059, the last holding
                    ' KARI5hanarei.
                    strSql = strSql & ",J0053 =  " & rsTBL01J0051 - rsTBL01J0052 - rsTBL01J0055 - rsTBL01J0056 & ""
                    strSql = strSql & ",J0058 =  " & NNNNJ0053 & ""
                    strSql = strSql & ",J0059 =  " & KARI5hanarei & ""
                    ' The general subtotals are stored here, after every input they were built
                    ' from has been written.
                    strSql = strSql & ",J0061 =  " & NNNNJ0061 & ""
                    strSql = strSql & ",J0062 =  " & NNNNJ0062 & ""
                    ' The fifth group's J0079 receives J0072 unchanged.
                    strSql = strSql & ",J0073 =  " & rsTBL01J0071 - rsTBL01J0072 - rsTBL01J0075 - rsTBL01J0076 & ""
                    strSql = strSql & ",J0078 =  " & YYYYJ0078 & ""
                    strSql = strSql & ",J0079 =  " & YYYYJ0079 & ""
                    ' Only five targets come from the J3501 to J3505 pairs: J0081, J0082, J0083,
                    ' J0085 and J0086.
                    strSql = strSql & ",J0081 =  " & Refer2("JISY09F22", "J3501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J3501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0082 =  " & Refer2("JISY09F22", "J3502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J3502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0083 =  " & Refer2("JISY09F22", "J3503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J3503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0085 =  " & Refer2("JISY09F22", "J3504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J3504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0086 =  " & Refer2("JISY09F22", "J3505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J3505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    ' The facility 同 pair is stored next to the amounts it was added into.
                    strSql = strSql & ",J0088 =  " & 同算入分施設 & ""
                    strSql = strSql & ",J0089 =  " & 同非算入分施設 & ""
                    ' The sixth group follows the fifth group's three-column pattern.
                    strSql = strSql & ",J0093 =  " & rsTBL01J0091 - rsTBL01J0092 - rsTBL01J0095 - rsTBL01J0096 & ""
                    strSql = strSql & ",J0098 =  " & YYYYJ0098 & ""
                    strSql = strSql & ",J0099 =  " & YYYYJ0099 & ""
                    ' The J4501 to J4505 pairs fill J0101, J0102, J0103, J0105 and J0106.
                    strSql = strSql & ",J0101 =  " & Refer2("JISY09F22", "J4501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J4501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0102 =  " & Refer2("JISY09F22", "J4502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J4502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0103 =  " & Refer2("JISY09F22", "J4503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J4503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0105 =  " & Refer2("JISY09F22", "J4504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J4504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    strSql = strSql & ",J0106 =  " & Refer2("JISY09F22", "J4505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") +
                                                    Refer2("JISY09F22B", "J4505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "") & ""
                    ' The 外 values are stored as they were used in the facility subtotals.
                    strSql = strSql & ",J0108 =  " & 外508 & ""
                    strSql = strSql & ",J0109 =  " & 外509 & ""
                    ' The eighth group writes J0113, J0118 and J0119 in the same pattern.
                    strSql = strSql & ",J0113 =  " & rsTBL01J0111 - rsTBL01J0112 - rsTBL01J0115 - rsTBL01J0116 & ""
                    strSql = strSql & ",J0118 =  " & YYYYJ0118 & ""
                    strSql = strSql & ",J0119 =  " & YYYYJ0119 & ""
                    ' The facility subtotals are stored here.
                    strSql = strSql & ",J0121 =  " & NNNNJ0121 & ""
                    strSql = strSql & ",J0122 =  " & NNNNJ0122 & ""
                    ' Target and variable names differ here: J0138 receives YYYYJ0133, and J0139
                    ' receives the separately rounded NNNNJ0139.
                    strSql = strSql & ",J0133 =  " & rsTBL01J0131 - rsTBL01J0132 - rsTBL01J0135 - rsTBL01J0136 & ""
                    strSql = strSql & ",J0138 =  " & YYYYJ0133 & ""
                    strSql = strSql & ",J0139 =  " & NNNNJ0139 & ""
                    ' The tenth group writes its difference columns, then the combined
                    ' ninth-plus-tenth totals.
                    strSql = strSql & ",J0143 =  " & rsTBL01J0141 - rsTBL01J0142 - rsTBL01J0145 - rsTBL01J0146 & ""
                    strSql = strSql & ",J0148 =  " & YYYYJ0148 & ""
                    strSql = strSql & ",J0149 =  " & YYYYJ0149 & ""
                    strSql = strSql & ",J0151 =  " & NNNNJ0151 & ""
                    strSql = strSql & ",J0152 =  " & NNNNJ0152 & ""
                    ' J0168 receives YYYYJ0163, and J0169 receives NNNNJ0183, the single-factor
                    ' result.
                    strSql = strSql & ",J0163 =  " & rsTBL01J0161 - rsTBL01J0162 - rsTBL01J0165 - rsTBL01J0166 & ""
                    strSql = strSql & ",J0168 =  " & YYYYJ0163 & ""
                    strSql = strSql & ",J0169 =  " & NNNNJ0183 & ""
                    ' The thirteenth group writes its columns, then the combined
                    ' twelfth-plus-thirteenth totals.
                    strSql = strSql & ",J0173 =  " & rsTBL01J0171 - rsTBL01J0172 - rsTBL01J0175 - rsTBL01J0176 & ""
                    strSql = strSql & ",J0178 =  " & YYYYJ0173 & ""
                    strSql = strSql & ",J0179 =  " & YYYYJ0179 & ""
                    strSql = strSql & ",J0181 =  " & NNNNJ0181 & ""
                    strSql = strSql & ",J0182 =  " & NNNNJ0182 & ""
                    ' J0191 receives NNNNJ0197 and J0192 receives N0193, despite the mismatched
                    ' variable names.
                    strSql = strSql & ",J0191 =  " & NNNNJ0197 & ""
                    strSql = strSql & ",J0192 =  " & N0193 & ""
                    ' J0193 is the second-side grand total divided by the first, rounded to 8
                    ' decimal places. For example, 650 / 1,000 gives 0.65. A zero first total
                    ' writes 0 instead of dividing, because Decimal division by zero would throw.
                    strSql = strSql & ",J0193 =  " & If(NNNNJ0197 = 0, 0, _common.Round(N0193 / NNNNJ0197, 8, enmRoundType.ROUND_OFF)) & ""

                    ' Keyed on the PKSEQ just read, so each selected row updates only itself.
                    strSql = strSql & " where PKSEQ = " & RS.Item("tb1_PKSEQ") & ";"

                    ' The row's UPDATE runs before the next Read. This method opens no transaction
                    ' of its own, so if an exception occurs on a later row, the rows already
                    ' handled have had their updates sent.
                    _database.ExecuteSql(strSql)

                Loop

            End If

            ' Reached once the loop ends. An empty result reaches it too, via the skipped If.
            J08021更 = True
            Exit Function

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException for the caller.
            Throw New Exception("J08021更 " & ex.Message, ex)
        Finally
            ' A Finally block also runs on the Exit Function path, so the reader is disposed on
            ' success as well as on failure.
            If RS IsNot Nothing Then RS.Dispose()
        End Try

    End Function

End Class
