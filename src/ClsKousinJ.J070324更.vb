' Recalculates derived amounts on every JISY08K7 row with KBN '7324' for the current FiscalYear
' and PrefectureNumber, for insurer numbers 300 to 887, and writes them back to the same row. Each
' row is read through an ODBC reader. Extra values come from the JISY08KF732 row with the same
' NENDO, TCD, HCD and KBN, and a rate comes from 基礎率, all fetched through Refer2. The method then
' forms differences, floored 80 percent shares, section subtotals, grand totals and a ratio, and
' issues one UPDATE keyed by PKSEQ per row. It relies on the class members FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _common being set before the call.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.IO.File

Imports System.Math
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    Public Function J070324更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim dr1 As OdbcDataReader = Nothing

        ' False is only the initial value. Every path either reaches the True assignment after the
        ' loop or rethrows from the Catch, so callers get True or an exception, never False.
        J070324更 = False

        ' The select aliases each column with a tb1_ prefix, and the loop below reads fields by
        ' exactly these aliases. A column added here must use the same alias form to be readable
        ' by name.
        Dim strSQL1 As String = "select "
        strSQL1 += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL1 += ",tb1.NENDO as tb1_NENDO"
        strSQL1 += ",tb1.TUKI as tb1_TUKI"
        strSQL1 += ",tb1.TCD as tb1_TCD"
        strSQL1 += ",tb1.HCD as tb1_HCD"
        strSQL1 += ",tb1.DIV as tb1_DIV"
        strSQL1 += ",tb1.KBN as tb1_KBN"
        strSQL1 += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL1 += ",tb1.J0001 as tb1_J0001"
        strSQL1 += ",tb1.J0011 as tb1_J0011"
        strSQL1 += ",tb1.J0012 as tb1_J0012"
        strSQL1 += ",tb1.J0013 as tb1_J0013"
        strSQL1 += ",tb1.J0015 as tb1_J0015"
        strSQL1 += ",tb1.J0016 as tb1_J0016"
        strSQL1 += ",tb1.J0017 as tb1_J0017"
        strSQL1 += ",tb1.J0018 as tb1_J0018"
        strSQL1 += ",tb1.J0019 as tb1_J0019"
        strSQL1 += ",tb1.J0021 as tb1_J0021"
        strSQL1 += ",tb1.J0022 as tb1_J0022"
        strSQL1 += ",tb1.J0023 as tb1_J0023"
        strSQL1 += ",tb1.J0025 as tb1_J0025"
        strSQL1 += ",tb1.J0026 as tb1_J0026"
        strSQL1 += ",tb1.J0027 as tb1_J0027"
        strSQL1 += ",tb1.J0028 as tb1_J0028"
        strSQL1 += ",tb1.J0029 as tb1_J0029"
        strSQL1 += ",tb1.J0031 as tb1_J0031"
        strSQL1 += ",tb1.J0032 as tb1_J0032"
        strSQL1 += ",tb1.J0033 as tb1_J0033"
        strSQL1 += ",tb1.J0035 as tb1_J0035"
        strSQL1 += ",tb1.J0036 as tb1_J0036"
        strSQL1 += ",tb1.J0037 as tb1_J0037"
        strSQL1 += ",tb1.J0038 as tb1_J0038"
        strSQL1 += ",tb1.J0039 as tb1_J0039"
        strSQL1 += ",tb1.J0041 as tb1_J0041"
        strSQL1 += ",tb1.J0042 as tb1_J0042"
        strSQL1 += ",tb1.J0043 as tb1_J0043"
        strSQL1 += ",tb1.J0045 as tb1_J0045"
        strSQL1 += ",tb1.J0046 as tb1_J0046"
        strSQL1 += ",tb1.J0047 as tb1_J0047"
        strSQL1 += ",tb1.J0048 as tb1_J0048"
        strSQL1 += ",tb1.J0049 as tb1_J0049"
        strSQL1 += ",tb1.J0051 as tb1_J0051"
        strSQL1 += ",tb1.J0052 as tb1_J0052"
        strSQL1 += ",tb1.J0053 as tb1_J0053"
        strSQL1 += ",tb1.J0055 as tb1_J0055"
        strSQL1 += ",tb1.J0056 as tb1_J0056"
        strSQL1 += ",tb1.J0057 as tb1_J0057"
        strSQL1 += ",tb1.J0058 as tb1_J0058"
        strSQL1 += ",tb1.J0059 as tb1_J0059"
        strSQL1 += ",tb1.J0061 as tb1_J0061"
        strSQL1 += ",tb1.J0062 as tb1_J0062"
        strSQL1 += ",tb1.J0063 as tb1_J0063"
        strSQL1 += ",tb1.J0071 as tb1_J0071"
        strSQL1 += ",tb1.J0072 as tb1_J0072"
        strSQL1 += ",tb1.J0073 as tb1_J0073"
        strSQL1 += ",tb1.J0075 as tb1_J0075"
        strSQL1 += ",tb1.J0076 as tb1_J0076"
        strSQL1 += ",tb1.J0078 as tb1_J0078"
        strSQL1 += ",tb1.J0079 as tb1_J0079"
        strSQL1 += ",tb1.J0081 as tb1_J0081"
        strSQL1 += ",tb1.J0082 as tb1_J0082"
        strSQL1 += ",tb1.J0083 as tb1_J0083"
        strSQL1 += ",tb1.J0085 as tb1_J0085"
        strSQL1 += ",tb1.J0086 as tb1_J0086"
        strSQL1 += ",tb1.J0088 as tb1_J0088"
        strSQL1 += ",tb1.J0089 as tb1_J0089"
        strSQL1 += ",tb1.J0091 as tb1_J0091"
        strSQL1 += ",tb1.J0092 as tb1_J0092"
        strSQL1 += ",tb1.J0093 as tb1_J0093"
        strSQL1 += ",tb1.J0095 as tb1_J0095"
        strSQL1 += ",tb1.J0096 as tb1_J0096"
        strSQL1 += ",tb1.J0098 as tb1_J0098"
        strSQL1 += ",tb1.J0099 as tb1_J0099"
        strSQL1 += ",tb1.J0101 as tb1_J0101"
        strSQL1 += ",tb1.J0102 as tb1_J0102"
        strSQL1 += ",tb1.J0103 as tb1_J0103"
        strSQL1 += ",tb1.J0105 as tb1_J0105"
        strSQL1 += ",tb1.J0106 as tb1_J0106"
        strSQL1 += ",tb1.J0108 as tb1_J0108"
        strSQL1 += ",tb1.J0109 as tb1_J0109"
        strSQL1 += ",tb1.J0111 as tb1_J0111"
        strSQL1 += ",tb1.J0112 as tb1_J0112"
        strSQL1 += ",tb1.J0113 as tb1_J0113"
        strSQL1 += ",tb1.J0115 as tb1_J0115"
        strSQL1 += ",tb1.J0116 as tb1_J0116"
        strSQL1 += ",tb1.J0118 as tb1_J0118"
        strSQL1 += ",tb1.J0119 as tb1_J0119"
        strSQL1 += ",tb1.J0121 as tb1_J0121"
        strSQL1 += ",tb1.J0122 as tb1_J0122"
        strSQL1 += ",tb1.J0123 as tb1_J0123"
        strSQL1 += ",tb1.J0131 as tb1_J0131"
        strSQL1 += ",tb1.J0132 as tb1_J0132"
        strSQL1 += ",tb1.J0133 as tb1_J0133"
        strSQL1 += ",tb1.J0135 as tb1_J0135"
        strSQL1 += ",tb1.J0136 as tb1_J0136"
        strSQL1 += ",tb1.J0137 as tb1_J0137"
        strSQL1 += ",tb1.J0138 as tb1_J0138"
        strSQL1 += ",tb1.J0139 as tb1_J0139"
        strSQL1 += ",tb1.J0141 as tb1_J0141"
        strSQL1 += ",tb1.J0142 as tb1_J0142"
        strSQL1 += ",tb1.J0143 as tb1_J0143"
        strSQL1 += ",tb1.J0145 as tb1_J0145"
        strSQL1 += ",tb1.J0146 as tb1_J0146"
        strSQL1 += ",tb1.J0147 as tb1_J0147"
        strSQL1 += ",tb1.J0148 as tb1_J0148"
        strSQL1 += ",tb1.J0149 as tb1_J0149"
        strSQL1 += ",tb1.J0151 as tb1_J0151"
        strSQL1 += ",tb1.J0152 as tb1_J0152"
        strSQL1 += ",tb1.J0161 as tb1_J0161"
        strSQL1 += ",tb1.J0162 as tb1_J0162"
        strSQL1 += ",tb1.J0163 as tb1_J0163"
        strSQL1 += ",tb1.J0165 as tb1_J0165"
        strSQL1 += ",tb1.J0166 as tb1_J0166"
        strSQL1 += ",tb1.J0167 as tb1_J0167"
        strSQL1 += ",tb1.J0168 as tb1_J0168"
        strSQL1 += ",tb1.J0169 as tb1_J0169"
        strSQL1 += ",tb1.J0171 as tb1_J0171"
        strSQL1 += ",tb1.J0172 as tb1_J0172"
        strSQL1 += ",tb1.J0173 as tb1_J0173"
        strSQL1 += ",tb1.J0175 as tb1_J0175"
        strSQL1 += ",tb1.J0176 as tb1_J0176"
        strSQL1 += ",tb1.J0177 as tb1_J0177"
        strSQL1 += ",tb1.J0178 as tb1_J0178"
        strSQL1 += ",tb1.J0179 as tb1_J0179"
        strSQL1 += ",tb1.J0181 as tb1_J0181"
        strSQL1 += ",tb1.J0182 as tb1_J0182"
        strSQL1 += ",tb1.J0191 as tb1_J0191"
        strSQL1 += ",tb1.J0192 as tb1_J0192"
        strSQL1 += ",tb1.J0193 as tb1_J0193"
        strSQL1 += " from JISY08K7 as tb1"

        strSQL1 += "  where "
        strSQL1 += "tb1.NENDO = " & " '" & FiscalYear & "' "
        strSQL1 += " and "
        strSQL1 += "tb1.TCD = " & " " & PrefectureNumber.ToString & " "

        '追加
        strSQL1 += " and "
        ' gikbn1 is written into the SQL as a literal, so each branch reduces to a constant test
        ' such as "0 = 0". For gikbn1 = 0, only the first branch can be true, so only HCD =
        ' InsurerNumber rows qualify.
        strSQL1 += "((tb1.HCD = " & " " & InsurerNumber.ToString & " "
        strSQL1 += " and " & " " & gikbn1.ToString & " = 0" & ")"
        strSQL1 += " or "
        strSQL1 += "( "
        ' The scalar subquery finds the master row with the same TCD and HCD as the current row.
        ' If no master row exists, the subquery yields NULL, "NULL = 1" is not true in SQL, and
        ' the row is excluded when gikbn1 = 1.
        strSQL1 += "(select SEL from 保険者マスタ where  TCD = tb1.TCD " & " " & " and  HCD = tb1.HCD) " & " " & " = 1"
        strSQL1 += " and "
        strSQL1 += " " & gikbn1.ToString & "= 1))"

        strSQL1 += " and "
        ' This range applies in both modes. With gikbn1 = 0 and an InsurerNumber outside 300 to
        ' 887, the query returns no rows.
        strSQL1 += " tb1.HCD between 300 and 887 " '取合ばらばらでも　５回線以上だが　範囲で見る　090217
        strSQL1 += " and "
        ' Because of this filter, dr1_KBN read in the loop is always '7324'. The JISY08KF732
        ' lookups therefore always search for KBN '7324'.
        strSQL1 += " tb1.KBN = '7324' "


        Try
            'クエリーの実行
            dr1 = _database.ExecuteSql2(strSQL1)

            ' With no matching rows the loop is skipped, nothing is updated, and the method still
            ' returns True.
            If dr1.HasRows Then

                ' These locals are declared once, outside the loop. Each iteration overwrites them
                ' from the current row, so no value carries over between rows. Every one used in a
                ' calculation is assigned before that calculation runs.
                Dim dr1_NENDO As DateTime
                Dim dr1_KBN As String

                Dim dr1_J0011 As Decimal
                Dim dr1_J0012 As Decimal
                Dim dr1_J0015 As Decimal
                Dim dr1_J0016 As Decimal
                Dim dr1_J0017 As Decimal

                ' The ...08 and ...09 values come from JISY08KF732, not from tb1. They are kept in
                ' variables because each is used twice: in the section totals and in the UPDATE.
                Dim dr1_J1508 As Decimal
                Dim dr1_J1509 As Decimal

                Dim dr1_J0031 As Decimal
                Dim dr1_J0032 As Decimal
                Dim dr1_J0035 As Decimal
                Dim dr1_J0036 As Decimal
                Dim dr1_J0037 As Decimal

                Dim dr1_J2508 As Decimal
                Dim dr1_J2509 As Decimal

                Dim dr1_J0051 As Decimal
                Dim dr1_J0052 As Decimal
                Dim dr1_J0055 As Decimal
                Dim dr1_J0056 As Decimal
                Dim dr1_J0057 As Decimal

                Dim dr1_J0071 As Decimal
                Dim dr1_J0072 As Decimal
                Dim dr1_J0075 As Decimal
                Dim dr1_J0076 As Decimal

                Dim dr1_J3508 As Decimal
                Dim dr1_J3509 As Decimal

                Dim dr1_J0091 As Decimal
                Dim dr1_J0092 As Decimal
                Dim dr1_J0095 As Decimal
                Dim dr1_J0096 As Decimal

                Dim dr1_J4508 As Decimal
                Dim dr1_J4509 As Decimal

                Dim dr1_J0111 As Decimal
                Dim dr1_J0112 As Decimal
                Dim dr1_J0115 As Decimal
                Dim dr1_J0116 As Decimal

                Dim dr1_J0131 As Decimal 'ﾌｫｰﾐｭﾗ1
                Dim dr1_J0132 As Decimal 'ﾌｫｰﾐｭﾗ1
                Dim dr1_J0135 As Decimal '支出金
                Dim dr1_J0136 As Decimal '支出金
                Dim dr1_J0137 As Decimal '国負担額

                Dim dr1_J0141 As Decimal 'ﾌｫｰﾐｭﾗ2
                Dim dr1_J0142 As Decimal 'ﾌｫｰﾐｭﾗ2
                Dim dr1_J0145 As Decimal '支出金
                Dim dr1_J0146 As Decimal '支出金
                Dim dr1_J0147 As Decimal '国負担額

                Dim dr1_J0161 As Decimal 'ﾌｫｰﾐｭﾗ4
                Dim dr1_J0162 As Decimal 'ﾌｫｰﾐｭﾗ4
                Dim dr1_J0165 As Decimal '支出金
                Dim dr1_J0166 As Decimal '支出金
                Dim dr1_J0167 As Decimal '国負担額

                Dim dr1_J0171 As Decimal 'ﾌｫｰﾐｭﾗ5
                Dim dr1_J0172 As Decimal 'ﾌｫｰﾐｭﾗ5
                Dim dr1_J0175 As Decimal '支出金
                Dim dr1_J0176 As Decimal '支出金
                Dim dr1_J0177 As Decimal '国負担額

                Dim dr1_J0001 As Decimal

                Dim dr1_J0018_1 As Decimal
                Dim dr1_J0019_1 As Decimal
                Dim dr1_J0038_1 As Decimal
                Dim dr1_J0039_1 As Decimal
                Dim dr1_J0058_1 As Decimal
                Dim dr1_J0059_1 As Decimal
                Dim dr1_J0061_1 As Decimal
                Dim dr1_J0062_1 As Decimal

                Dim dr1_J0078_1 As Decimal
                Dim dr1_J0079_1 As Decimal
                Dim dr1_J0098_1 As Decimal
                Dim dr1_J0099_1 As Decimal
                Dim dr1_J0118_1 As Decimal
                Dim dr1_J0119_1 As Decimal
                Dim dr1_J0121_1 As Decimal
                Dim dr1_J0122_1 As Decimal

                Dim dr1_J0138_1 As Decimal
                Dim dr1_J0139_1 As Decimal
                Dim dr1_J0148_1 As Decimal
                Dim dr1_J0149_1 As Decimal
                Dim dr1_J0151_1 As Decimal
                Dim dr1_J0152_1 As Decimal

                Dim dr1_J0168_1 As Decimal
                Dim dr1_J0169_1 As Decimal
                Dim dr1_J0178_1 As Decimal
                Dim dr1_J0179_1 As Decimal
                Dim dr1_J0181_1 As Decimal
                Dim dr1_J0182_1 As Decimal

                Dim dr1_J0191_1 As Decimal
                Dim dr1_J0192_1 As Decimal

                'ホントは小数点第１位を四捨五入→近似値を取得

                While dr1.Read

                    dr1_NENDO = dr1("tb1_NENDO")
                    dr1_KBN = dr1("tb1_KBN")

                    dr1_J0011 = dr1("tb1_J0011")
                    dr1_J0012 = dr1("tb1_J0012")
                    dr1_J0015 = dr1("tb1_J0015")
                    dr1_J0016 = dr1("tb1_J0016")
                    dr1_J0017 = dr1("tb1_J0017")

                    ' Refer2 takes a table, a column and a WHERE condition, plus "". The condition
                    ' matches the companion row on NENDO, TCD, HCD and KBN, in the same form as
                    ' every other JISY08KF732 lookup in this loop. Each call is a separate lookup,
                    ' so one tb1 row triggers eight of these held values plus 22 more inside the
                    ' UPDATE text.
                    dr1_J1508 = Refer2("JISY08KF732", "J1508", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    dr1_J1509 = Refer2("JISY08KF732", "J1509", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    dr1_J0031 = dr1("tb1_J0031")
                    dr1_J0032 = dr1("tb1_J0032")
                    dr1_J0035 = dr1("tb1_J0035")
                    dr1_J0036 = dr1("tb1_J0036")
                    dr1_J0037 = dr1("tb1_J0037")

                    dr1_J2508 = Refer2("JISY08KF732", "J2508", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    dr1_J2509 = Refer2("JISY08KF732", "J2509", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    dr1_J0051 = dr1("tb1_J0051")
                    dr1_J0052 = dr1("tb1_J0052")
                    dr1_J0055 = dr1("tb1_J0055")
                    dr1_J0056 = dr1("tb1_J0056")
                    dr1_J0057 = dr1("tb1_J0057")

                    dr1_J0071 = dr1("tb1_J0071")
                    dr1_J0072 = dr1("tb1_J0072")
                    dr1_J0075 = dr1("tb1_J0075")
                    dr1_J0076 = dr1("tb1_J0076")

                    dr1_J3508 = Refer2("JISY08KF732", "J3508", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    dr1_J3509 = Refer2("JISY08KF732", "J3509", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    dr1_J0091 = dr1("tb1_J0091")
                    dr1_J0092 = dr1("tb1_J0092")
                    dr1_J0095 = dr1("tb1_J0095")
                    dr1_J0096 = dr1("tb1_J0096")

                    dr1_J4508 = Refer2("JISY08KF732", "J4508", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    dr1_J4509 = Refer2("JISY08KF732", "J4509", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    dr1_J0111 = dr1("tb1_J0111")
                    dr1_J0112 = dr1("tb1_J0112")
                    dr1_J0115 = dr1("tb1_J0115")
                    dr1_J0116 = dr1("tb1_J0116")

                    dr1_J0131 = dr1("tb1_J0131")
                    dr1_J0132 = dr1("tb1_J0132")
                    dr1_J0135 = dr1("tb1_J0135")
                    dr1_J0136 = dr1("tb1_J0136")

                    dr1_J0141 = dr1("tb1_J0141")
                    dr1_J0142 = dr1("tb1_J0142")
                    dr1_J0145 = dr1("tb1_J0145")
                    dr1_J0146 = dr1("tb1_J0146")

                    dr1_J0147 = dr1("tb1_J0147")

                    dr1_J0161 = dr1("tb1_J0161")
                    dr1_J0162 = dr1("tb1_J0162")
                    dr1_J0165 = dr1("tb1_J0165")
                    dr1_J0166 = dr1("tb1_J0166")

                    dr1_J0171 = dr1("tb1_J0171")
                    dr1_J0172 = dr1("tb1_J0172")
                    dr1_J0175 = dr1("tb1_J0175")
                    dr1_J0176 = dr1("tb1_J0176")
                    dr1_J0177 = dr1("tb1_J0177")

                    ' The rate row is chosen by year and 区分コード 13 only, so every tb1 row with the
                    ' same NENDO gets the same rate.
                    dr1_J0001 = Refer2("基礎率", "率", "年度 = '" & dr1_NENDO & "' And " & "区分コード = 13", "")

                    ' Difference pattern used for each section: the first column minus the fifth
                    ' (J0011 - J0015). The companion ...19 value is the second column plus the
                    ' seventh.
                    dr1_J0018_1 = dr1_J0011 - dr1_J0015
                    dr1_J0019_1 = dr1_J0012 + dr1_J0017
                    dr1_J0038_1 = dr1_J0031 - dr1_J0035
                    ' Takes 80 percent of the difference, rounds it down to a whole number, then
                    ' adds J0037. Example: J0038_1 = 1234 gives 1234 * 8 / 10 = 987.2, rounded
                    ' down to 987, then plus J0037.
                    dr1_J0039_1 = _common.Round(dr1_J0038_1 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + dr1_J0037
                    dr1_J0058_1 = dr1_J0051 - dr1_J0055
                    dr1_J0059_1 = _common.Round(dr1_J0058_1 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + dr1_J0057

                    dr1_J0061_1 = dr1_J0018_1 + dr1_J1508 + dr1_J0038_1 + dr1_J2508 + dr1_J0058_1
                    dr1_J0062_1 = dr1_J0019_1 + dr1_J1509 + dr1_J0039_1 + dr1_J2509 + dr1_J0059_1

                    ' This block takes the second column as is (J0079 = J0072), with no 80 percent
                    ' share and no seventh-column addition.
                    dr1_J0078_1 = dr1_J0071 - dr1_J0075
                    dr1_J0079_1 = dr1_J0072
                    dr1_J0098_1 = dr1_J0091 - dr1_J0095
                    dr1_J0099_1 = dr1_J0092

                    dr1_J0118_1 = dr1_J0111 - dr1_J0115
                    dr1_J0119_1 = dr1_J0112

                    dr1_J0121_1 = dr1_J0078_1 + dr1_J3508 + dr1_J0098_1 + dr1_J4508 + dr1_J0118_1
                    dr1_J0122_1 = dr1_J0079_1 + dr1_J3509 + dr1_J0099_1 + dr1_J4509 + dr1_J0119_1

                    dr1_J0138_1 = dr1_J0131 - dr1_J0135              '額

                    ' The 80 percent share and the rate share are each rounded down separately
                    ' before being added. Example with rate 0.05: an amount of 999 gives 799 + 49
                    ' = 848, while an amount of 1000 gives 800 + 50 = 850.
                    dr1_J0139_1 = _common.Round(dr1_J0138_1 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(dr1_J0138_1 * dr1_J0001, 0, enmRoundType.ROUND_DOWN)

                    dr1_J0148_1 = dr1_J0141 - dr1_J0145              '額
                    dr1_J0149_1 = dr1_J0142 + dr1_J0147
                    dr1_J0151_1 = dr1_J0138_1 + dr1_J0148_1        '計

                    dr1_J0152_1 = dr1_J0139_1 + dr1_J0149_1

                    dr1_J0168_1 = dr1_J0161 - dr1_J0165              '額

                    dr1_J0169_1 = _common.Round(dr1_J0168_1 * (0.8 + dr1_J0001), 0, enmRoundType.ROUND_DOWN)

                    dr1_J0178_1 = dr1_J0171 - dr1_J0175              '額
                    dr1_J0179_1 = dr1_J0172 + dr1_J0177

                    dr1_J0181_1 = dr1_J0168_1 + dr1_J0178_1            '計
                    dr1_J0182_1 = dr1_J0169_1 + dr1_J0179_1          '計

                    dr1_J0191_1 = dr1_J0061_1 + dr1_J0121_1 + dr1_J0151_1 + dr1_J0181_1
                    dr1_J0192_1 = dr1_J0062_1 + dr1_J0122_1 + dr1_J0152_1 + dr1_J0182_1

                    ' The SET list is rebuilt for each row and holds only numeric values, so it
                    ' depends on the Decimal values turning into text the database accepts as
                    ' numbers.
                    Dim strwq As String

                    strwq = "UPDATE JISY08K7 SET "

                    ' The rate goes in without quotes, since J0001 is written back as a plain
                    ' number.
                    strwq += " J0001 = " & " " & dr1_J0001
                    ' In VB, & binds more loosely than -, so the four-way subtraction is done as
                    ' numbers first and then appended. Example: 100 - 30 - 10 - 5 appends " 55".
                    ' This ...13 value is written but not reused in any total.
                    strwq += ",J0013 = " & " " & dr1_J0011 - dr1_J0012 - dr1_J0015 - dr1_J0016
                    strwq += ",J0018 = " & " " & dr1_J0018_1
                    strwq += ",J0019 = " & " " & dr1_J0019_1
                    ' J0021, J0022 and J0023 are copied from J1501 to J1503, and then J0025, J0026
                    ' and J0027 from J1504 to J1506. The tb1 numbering skips ...24 while the
                    ' lookup numbering runs on, and the same mapping repeats for the 25xx, 35xx
                    ' and 45xx blocks.
                    strwq += ",J0021 = " & " " & Refer2("JISY08KF732", "J1501", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0022 = " & " " & Refer2("JISY08KF732", "J1502", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0023 = " & " " & Refer2("JISY08KF732", "J1503", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0025 = " & " " & Refer2("JISY08KF732", "J1504", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0026 = " & " " & Refer2("JISY08KF732", "J1505", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0027 = " & " " & Refer2("JISY08KF732", "J1506", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    strwq += ",J0028 = " & " " & dr1_J1508
                    strwq += ",J0029 = " & " " & dr1_J1509
                    strwq += ",J0033 = " & " " & dr1_J0031 - dr1_J0032 - dr1_J0035 - dr1_J0036
                    strwq += ",J0038 = " & " " & dr1_J0038_1
                    strwq += ",J0039 = " & " " & dr1_J0039_1

                    strwq += ",J0041 = " & " " & Refer2("JISY08KF732", "J2501", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0042 = " & " " & Refer2("JISY08KF732", "J2502", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0043 = " & " " & Refer2("JISY08KF732", "J2503", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0045 = " & " " & Refer2("JISY08KF732", "J2504", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0046 = " & " " & Refer2("JISY08KF732", "J2505", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0047 = " & " " & Refer2("JISY08KF732", "J2506", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    strwq += ",J0048 = " & " " & dr1_J2508
                    strwq += ",J0049 = " & " " & dr1_J2509
                    strwq += ",J0053 = " & " " & dr1_J0051 - dr1_J0052 - dr1_J0055 - dr1_J0056
                    strwq += ",J0058 = " & " " & dr1_J0058_1
                    strwq += ",J0059 = " & " " & dr1_J0059_1

                    strwq += ",J0061 = " & " " & dr1_J0061_1
                    strwq += ",J0062 = " & " " & dr1_J0062_1
                    strwq += ",J0063 = " & " " & 0

                    strwq += ",J0073 = " & " " & dr1_J0071 - dr1_J0072 - dr1_J0075 - dr1_J0076
                    strwq += ",J0078 = " & " " & dr1_J0078_1
                    strwq += ",J0079 = " & " " & dr1_J0079_1
                    strwq += ",J0081 = " & " " & Refer2("JISY08KF732", "J3501", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0082 = " & " " & Refer2("JISY08KF732", "J3502", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0083 = " & " " & Refer2("JISY08KF732", "J3503", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0085 = " & " " & Refer2("JISY08KF732", "J3504", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0086 = " & " " & Refer2("JISY08KF732", "J3505", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    strwq += ",J0088 = " & " " & dr1_J3508
                    strwq += ",J0089 = " & " " & dr1_J3509
                    strwq += ",J0093 = " & " " & dr1_J0091 - dr1_J0092 - dr1_J0095 - dr1_J0096
                    strwq += ",J0098 = " & " " & dr1_J0098_1
                    strwq += ",J0099 = " & " " & dr1_J0099_1

                    strwq += ",J0101 = " & " " & Refer2("JISY08KF732", "J4501", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0102 = " & " " & Refer2("JISY08KF732", "J4502", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0103 = " & " " & Refer2("JISY08KF732", "J4503", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0105 = " & " " & Refer2("JISY08KF732", "J4504", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")
                    strwq += ",J0106 = " & " " & Refer2("JISY08KF732", "J4505", "NENDO = " & "'" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = " & "'" & dr1_KBN & "'", "")

                    strwq += ",J0108 = " & " " & dr1_J4508
                    strwq += ",J0109 = " & " " & dr1_J4509
                    strwq += ",J0113 = " & " " & dr1_J0111 - dr1_J0112 - dr1_J0115 - dr1_J0116
                    strwq += ",J0118 = " & " " & dr1_J0118_1
                    strwq += ",J0119 = " & " " & dr1_J0119_1
                    strwq += ",J0121 = " & " " & dr1_J0121_1
                    strwq += ",J0122 = " & " " & dr1_J0122_1
                    strwq += ",J0123 = " & " " & 0

                    ' The Formula 1 balance (J0131 - J0132 - J0135 - J0136) is stored as computed
                    ' here and is not part of any total.
                    strwq += ",J0133 = " & " " & dr1_J0131 - dr1_J0132 - dr1_J0135 - dr1_J0136
                    strwq += ",J0138 = " & " " & dr1_J0138_1
                    strwq += ",J0139 = " & " " & dr1_J0139_1

                    strwq += ",J0143 = " & " " & dr1_J0141 - dr1_J0142 - dr1_J0145 - dr1_J0146
                    strwq += ",J0148 = " & " " & dr1_J0148_1
                    strwq += ",J0149 = " & " " & dr1_J0149_1

                    strwq += ",J0151 = " & " " & dr1_J0151_1
                    strwq += ",J0152 = " & " " & dr1_J0152_1

                    strwq += ",J0163 = " & " " & dr1_J0161 - dr1_J0162 - dr1_J0165 - dr1_J0166
                    strwq += ",J0168 = " & " " & dr1_J0168_1
                    strwq += ",J0169 = " & " " & dr1_J0169_1

                    strwq += ",J0173 = " & " " & dr1_J0171 - dr1_J0172 - dr1_J0175 - dr1_J0176
                    strwq += ",J0178 = " & " " & dr1_J0178_1
                    strwq += ",J0179 = " & " " & dr1_J0179_1

                    strwq += ",J0181 = " & " " & dr1_J0181_1
                    strwq += ",J0182 = " & " " & dr1_J0182_1

                    strwq += ",J0191 = " & " " & dr1_J0191_1
                    strwq += ",J0192 = " & " " & dr1_J0192_1

                    ' The ratio of the grand share total to the grand amount total, rounded off at
                    ' 8 decimal places. A zero denominator stores 0 instead of dividing. Example:
                    ' 850 / 1000 stores 0.85.
                    strwq += ",J0193 = " & " " & If(dr1_J0191_1 = 0, 0, _common.Round(dr1_J0192_1 / dr1_J0191_1, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ pins the UPDATE to the row just read, so each statement changes
                    ' exactly that one JISY08K7 row.
                    strwq += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as it is computed, before the next Read, while
                    ' the reader on the same table is still open.
                    _database.ExecuteSql(strwq)

                End While

            End If

            '戻り値
            J070324更 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the failing step can still be traced by the caller.
            Throw New Exception("J070324更 " & ex.Message, ex)

        Finally

            ' Runs on both success and failure. dr1 is still Nothing only when ExecuteSql2 itself
            ' threw, and in that case there is nothing to dispose.
            If dr1 IsNot Nothing Then dr1.Dispose()    'OdbcDataReaderオブジェクトの解放

        End Try

    End Function

End Class
