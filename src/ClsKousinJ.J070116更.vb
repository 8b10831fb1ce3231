Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Recalculates every selected KBN 7116 row of JISY08K7 for FiscalYear and PrefectureNumber and
    ''' writes the results back row by row. It returns True once all rows are written, including
    ''' when none match. Any failure is rethrown, so False is never returned.
    ''' </summary>
    Public Function J070116更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query got as far as opening
        ' a reader.
        Dim dataReader As OdbcDataReader = Nothing
        ' Only the assignment after the loop sets this to True; any exception leaves through the
        ' Catch block before Return ret is reached.
        Dim ret As Boolean = False
        ' Built once before the loop and sent once; the reader it opens stays open for the whole
        ' loop.
        Dim strSQL As String
        ' Rebuilt from scratch for every row, starting again at the UPDATE keyword, so no SET
        ' clause from the previous row can carry over into the next statement.
        Dim strUpdateSQL As String
        ' Every one of these that the loop reads or computes is assigned on each row, in both
        ' branches of each flag test. No value from the previous row can leak into the next row's
        ' sums or UPDATE.
        Dim AA7102_J0001 As Decimal
        Dim AA7102_J0011 As Decimal
        Dim AA7102_J0012 As Decimal
        Dim AA7102_J0013 As Decimal
        Dim AA7102_J0014 As Decimal
        Dim AA7102_J0015 As Decimal
        Dim AA7102_J0016 As Decimal
        Dim AA7102_J0017 As Decimal
        Dim AA7102_J0018 As Decimal
        Dim AA7102_J0019 As Decimal
        Dim AA7102_J0021 As Decimal
        Dim AA7102_J0022 As Decimal
        Dim AA7102_J0023 As Decimal
        Dim AA7102_J0024 As Decimal
        Dim AA7102_J0025 As Decimal
        Dim AA7102_J0026 As Decimal
        Dim AA7102_J0027 As Decimal
        Dim AA7102_J0028 As Decimal
        Dim AA7102_J0029 As Decimal
        Dim AA7102_J0031 As Decimal
        Dim AA7102_J0032 As Decimal
        Dim AA7102_J0033 As Decimal
        Dim AA7102_J0034 As Decimal
        Dim AA7102_J0035 As Decimal
        Dim AA7102_J0036 As Decimal
        Dim AA7102_J0037 As Decimal
        Dim AA7102_J0038 As Decimal
        Dim AA7102_J0039 As Decimal
        Dim AA7102_J0041 As Decimal
        Dim AA7102_J0042 As Decimal
        Dim AA7102_J0043 As Decimal
        Dim AA7102_J0044 As Decimal
        Dim AA7102_J0045 As Decimal
        Dim AA7102_J0046 As Decimal
        Dim AA7102_J0047 As Decimal
        Dim AA7102_J0048 As Decimal
        Dim AA7102_J0049 As Decimal
        Dim AA7102_J0051 As Decimal
        Dim AA7102_J0052 As Decimal
        Dim AA7102_J0053 As Decimal
        Dim AA7102_J0054 As Decimal
        Dim AA7102_J0055 As Decimal
        Dim AA7102_J0056 As Decimal
        Dim AA7102_J0057 As Decimal
        Dim AA7102_J0058 As Decimal
        Dim AA7102_J0059 As Decimal
        Dim AA7102_J0061 As Decimal
        Dim AA7102_J0062 As Decimal
        Dim AA7102_J0063 As Decimal
        Dim AA7102_J0071 As Decimal
        Dim AA7102_J0072 As Decimal
        Dim AA7102_J0073 As Decimal
        Dim AA7102_J0075 As Decimal
        Dim AA7102_J0076 As Decimal
        Dim AA7102_J0078 As Decimal
        Dim AA7102_J0079 As Decimal
        Dim AA7102_J0081 As Decimal
        Dim AA7102_J0082 As Decimal
        Dim AA7102_J0083 As Decimal
        Dim AA7102_J0085 As Decimal
        Dim AA7102_J0086 As Decimal
        Dim AA7102_J0088 As Decimal
        Dim AA7102_J0089 As Decimal
        Dim AA7102_J0091 As Decimal
        Dim AA7102_J0092 As Decimal
        Dim AA7102_J0093 As Decimal
        Dim AA7102_J0095 As Decimal
        Dim AA7102_J0096 As Decimal
        Dim AA7102_J0098 As Decimal
        Dim AA7102_J0099 As Decimal
        Dim AA7102_J0101 As Decimal
        Dim AA7102_J0102 As Decimal
        Dim AA7102_J0103 As Decimal
        Dim AA7102_J0105 As Decimal
        Dim AA7102_J0106 As Decimal
        Dim AA7102_J0108 As Decimal
        Dim AA7102_J0109 As Decimal
        Dim AA7102_J0111 As Decimal
        Dim AA7102_J0112 As Decimal
        Dim AA7102_J0113 As Decimal
        Dim AA7102_J0115 As Decimal
        Dim AA7102_J0116 As Decimal
        Dim AA7102_J0118 As Decimal
        Dim AA7102_J0119 As Decimal
        Dim AA7102_J0121 As Decimal
        Dim AA7102_J0122 As Decimal
        Dim AA7102_J0123 As Decimal
        Dim AA7102_J0131 As Decimal
        Dim AA7102_J0132 As Decimal
        Dim AA7102_J0133 As Decimal
        Dim AA7102_J0134 As Decimal
        Dim AA7102_J0135 As Decimal
        Dim AA7102_J0136 As Decimal
        Dim AA7102_J0137 As Decimal
        Dim AA7102_J0138 As Decimal
        Dim AA7102_J0139 As Decimal
        Dim AA7102_J0141 As Decimal
        Dim AA7102_J0142 As Decimal
        Dim AA7102_J0143 As Decimal
        Dim AA7102_J0144 As Decimal
        Dim AA7102_J0145 As Decimal
        Dim AA7102_J0146 As Decimal
        Dim AA7102_J0147 As Decimal
        Dim AA7102_J0148 As Decimal
        Dim AA7102_J0149 As Decimal
        Dim AA7102_J0151 As Decimal
        Dim AA7102_J0152 As Decimal
        Dim AA7102_J0161 As Decimal
        Dim AA7102_J0162 As Decimal
        Dim AA7102_J0163 As Decimal
        Dim AA7102_J0165 As Decimal
        Dim AA7102_J0166 As Decimal
        Dim AA7102_J0167 As Decimal
        Dim AA7102_J0168 As Decimal
        Dim AA7102_J0169 As Decimal
        Dim AA7102_J0171 As Decimal
        Dim AA7102_J0172 As Decimal
        Dim AA7102_J0173 As Decimal
        Dim AA7102_J0175 As Decimal
        Dim AA7102_J0176 As Decimal
        Dim AA7102_J0177 As Decimal
        Dim AA7102_J0178 As Decimal
        Dim AA7102_J0179 As Decimal
        Dim AA7102_J0181 As Decimal
        Dim AA7102_J0182 As Decimal
        Dim AA7102_J0191 As Decimal
        Dim AA7102_J0192 As Decimal
        Dim AA7102_J0193 As Decimal
        ' Holds this row's NENDO converted to Date under Option Strict Off. Only the base-rate
        ' lookup uses it, and there it is turned back into text by VB's Date-to-String conversion
        ' rather than passed as the raw column value.
        Dim NENDO1 As Date
        ' Taken from the row rather than written as a literal, and placed in quotes in every
        ' JISY08KF712 filter, so the related-sheet lookups match on the same KBN text the row
        ' holds.
        Dim KBN1 As String
        Dim TCD1 As Integer
        Dim HCD1 As Integer
        ' Reloaded for every row from 基礎率 with 区分コード 13 for that row's year. It feeds (139) and
        ' (169) and is also written to J0001.
        Dim r1 As Decimal   '平均率
        ' The J1 and J2 values fill the gaps in (61) and (62), and the J3 and J4 values fill the
        ' gaps in (121) and (122). Each sits between two of this table's own blocks.
        Dim J1508 As Decimal
        Dim J1509 As Decimal
        Dim J2508 As Decimal
        Dim J2509 As Decimal
        Dim J3508 As Decimal
        Dim J3509 As Decimal
        Dim J4508 As Decimal
        Dim J4509 As Decimal

        ' No transaction is begun, committed or rolled back anywhere in this method.
        Try

            ' Each column is aliased with a tb1_ prefix, and every reader lookup below uses that
            ' alias. A name that matches no alias makes the OdbcDataReader indexer throw, and the
            ' Catch turns that into this method's error.
            strSQL = "select "
            strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
            strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
            strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
            strSQL = strSQL & ",tb1.TCD as tb1_TCD"
            strSQL = strSQL & ",tb1.HCD as tb1_HCD"
            strSQL = strSQL & ",tb1.DIV as tb1_DIV"
            strSQL = strSQL & ",tb1.KBN as tb1_KBN"
            strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
            strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
            strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
            strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
            strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
            strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
            strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
            strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
            strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
            strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
            strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
            strSQL = strSQL & ",tb1.J0021 as tb1_J0021"
            strSQL = strSQL & ",tb1.J0022 as tb1_J0022"
            strSQL = strSQL & ",tb1.J0023 as tb1_J0023"
            strSQL = strSQL & ",tb1.J0024 as tb1_J0024"
            strSQL = strSQL & ",tb1.J0025 as tb1_J0025"
            strSQL = strSQL & ",tb1.J0026 as tb1_J0026"
            strSQL = strSQL & ",tb1.J0027 as tb1_J0027"
            strSQL = strSQL & ",tb1.J0028 as tb1_J0028"
            strSQL = strSQL & ",tb1.J0029 as tb1_J0029"
            strSQL = strSQL & ",tb1.J0031 as tb1_J0031"
            strSQL = strSQL & ",tb1.J0032 as tb1_J0032"
            strSQL = strSQL & ",tb1.J0033 as tb1_J0033"
            strSQL = strSQL & ",tb1.J0034 as tb1_J0034"
            strSQL = strSQL & ",tb1.J0035 as tb1_J0035"
            strSQL = strSQL & ",tb1.J0036 as tb1_J0036"
            strSQL = strSQL & ",tb1.J0037 as tb1_J0037"
            strSQL = strSQL & ",tb1.J0038 as tb1_J0038"
            strSQL = strSQL & ",tb1.J0039 as tb1_J0039"
            strSQL = strSQL & ",tb1.J0041 as tb1_J0041"
            strSQL = strSQL & ",tb1.J0042 as tb1_J0042"
            strSQL = strSQL & ",tb1.J0043 as tb1_J0043"
            strSQL = strSQL & ",tb1.J0044 as tb1_J0044"
            strSQL = strSQL & ",tb1.J0045 as tb1_J0045"
            strSQL = strSQL & ",tb1.J0046 as tb1_J0046"
            strSQL = strSQL & ",tb1.J0047 as tb1_J0047"
            strSQL = strSQL & ",tb1.J0048 as tb1_J0048"
            strSQL = strSQL & ",tb1.J0049 as tb1_J0049"
            strSQL = strSQL & ",tb1.J0051 as tb1_J0051"
            strSQL = strSQL & ",tb1.J0052 as tb1_J0052"
            strSQL = strSQL & ",tb1.J0053 as tb1_J0053"
            strSQL = strSQL & ",tb1.J0054 as tb1_J0054"
            strSQL = strSQL & ",tb1.J0055 as tb1_J0055"
            strSQL = strSQL & ",tb1.J0056 as tb1_J0056"
            strSQL = strSQL & ",tb1.J0057 as tb1_J0057"
            strSQL = strSQL & ",tb1.J0058 as tb1_J0058"
            strSQL = strSQL & ",tb1.J0059 as tb1_J0059"
            strSQL = strSQL & ",tb1.J0061 as tb1_J0061"
            strSQL = strSQL & ",tb1.J0062 as tb1_J0062"
            strSQL = strSQL & ",tb1.J0063 as tb1_J0063"
            strSQL = strSQL & ",tb1.J0071 as tb1_J0071"
            strSQL = strSQL & ",tb1.J0072 as tb1_J0072"
            strSQL = strSQL & ",tb1.J0073 as tb1_J0073"
            strSQL = strSQL & ",tb1.J0075 as tb1_J0075"
            strSQL = strSQL & ",tb1.J0076 as tb1_J0076"
            strSQL = strSQL & ",tb1.J0078 as tb1_J0078"
            strSQL = strSQL & ",tb1.J0079 as tb1_J0079"
            strSQL = strSQL & ",tb1.J0081 as tb1_J0081"
            strSQL = strSQL & ",tb1.J0082 as tb1_J0082"
            strSQL = strSQL & ",tb1.J0083 as tb1_J0083"
            strSQL = strSQL & ",tb1.J0085 as tb1_J0085"
            strSQL = strSQL & ",tb1.J0086 as tb1_J0086"
            strSQL = strSQL & ",tb1.J0088 as tb1_J0088"
            strSQL = strSQL & ",tb1.J0089 as tb1_J0089"
            strSQL = strSQL & ",tb1.J0091 as tb1_J0091"
            strSQL = strSQL & ",tb1.J0092 as tb1_J0092"
            strSQL = strSQL & ",tb1.J0093 as tb1_J0093"
            strSQL = strSQL & ",tb1.J0095 as tb1_J0095"
            strSQL = strSQL & ",tb1.J0096 as tb1_J0096"
            strSQL = strSQL & ",tb1.J0098 as tb1_J0098"
            strSQL = strSQL & ",tb1.J0099 as tb1_J0099"
            strSQL = strSQL & ",tb1.J0101 as tb1_J0101"
            strSQL = strSQL & ",tb1.J0102 as tb1_J0102"
            strSQL = strSQL & ",tb1.J0103 as tb1_J0103"
            strSQL = strSQL & ",tb1.J0105 as tb1_J0105"
            strSQL = strSQL & ",tb1.J0106 as tb1_J0106"
            strSQL = strSQL & ",tb1.J0108 as tb1_J0108"
            strSQL = strSQL & ",tb1.J0109 as tb1_J0109"
            strSQL = strSQL & ",tb1.J0111 as tb1_J0111"
            strSQL = strSQL & ",tb1.J0112 as tb1_J0112"
            strSQL = strSQL & ",tb1.J0113 as tb1_J0113"
            strSQL = strSQL & ",tb1.J0115 as tb1_J0115"
            strSQL = strSQL & ",tb1.J0116 as tb1_J0116"
            strSQL = strSQL & ",tb1.J0118 as tb1_J0118"
            strSQL = strSQL & ",tb1.J0119 as tb1_J0119"
            strSQL = strSQL & ",tb1.J0121 as tb1_J0121"
            strSQL = strSQL & ",tb1.J0122 as tb1_J0122"
            strSQL = strSQL & ",tb1.J0123 as tb1_J0123"
            strSQL = strSQL & ",tb1.J0131 as tb1_J0131"
            strSQL = strSQL & ",tb1.J0132 as tb1_J0132"
            strSQL = strSQL & ",tb1.J0133 as tb1_J0133"
            strSQL = strSQL & ",tb1.J0134 as tb1_J0134"
            strSQL = strSQL & ",tb1.J0135 as tb1_J0135"
            strSQL = strSQL & ",tb1.J0136 as tb1_J0136"
            strSQL = strSQL & ",tb1.J0137 as tb1_J0137"
            strSQL = strSQL & ",tb1.J0138 as tb1_J0138"
            strSQL = strSQL & ",tb1.J0139 as tb1_J0139"
            strSQL = strSQL & ",tb1.J0141 as tb1_J0141"
            strSQL = strSQL & ",tb1.J0142 as tb1_J0142"
            strSQL = strSQL & ",tb1.J0143 as tb1_J0143"
            strSQL = strSQL & ",tb1.J0144 as tb1_J0144"
            strSQL = strSQL & ",tb1.J0145 as tb1_J0145"
            strSQL = strSQL & ",tb1.J0146 as tb1_J0146"
            strSQL = strSQL & ",tb1.J0147 as tb1_J0147"
            strSQL = strSQL & ",tb1.J0148 as tb1_J0148"
            strSQL = strSQL & ",tb1.J0149 as tb1_J0149"
            strSQL = strSQL & ",tb1.J0151 as tb1_J0151"
            strSQL = strSQL & ",tb1.J0152 as tb1_J0152"
            strSQL = strSQL & ",tb1.J0161 as tb1_J0161"
            strSQL = strSQL & ",tb1.J0162 as tb1_J0162"
            strSQL = strSQL & ",tb1.J0163 as tb1_J0163"
            strSQL = strSQL & ",tb1.J0165 as tb1_J0165"
            strSQL = strSQL & ",tb1.J0166 as tb1_J0166"
            strSQL = strSQL & ",tb1.J0167 as tb1_J0167"
            strSQL = strSQL & ",tb1.J0168 as tb1_J0168"
            strSQL = strSQL & ",tb1.J0169 as tb1_J0169"
            strSQL = strSQL & ",tb1.J0171 as tb1_J0171"
            strSQL = strSQL & ",tb1.J0172 as tb1_J0172"
            strSQL = strSQL & ",tb1.J0173 as tb1_J0173"
            strSQL = strSQL & ",tb1.J0175 as tb1_J0175"
            strSQL = strSQL & ",tb1.J0176 as tb1_J0176"
            strSQL = strSQL & ",tb1.J0177 as tb1_J0177"
            strSQL = strSQL & ",tb1.J0178 as tb1_J0178"
            strSQL = strSQL & ",tb1.J0179 as tb1_J0179"
            strSQL = strSQL & ",tb1.J0181 as tb1_J0181"
            strSQL = strSQL & ",tb1.J0182 as tb1_J0182"
            strSQL = strSQL & ",tb1.J0191 as tb1_J0191"
            strSQL = strSQL & ",tb1.J0192 as tb1_J0192"
            strSQL = strSQL & ",tb1.J0193 as tb1_J0193"
            ' There is one flag per pair of derived lines: 01 for (18)/(19), 02 for (38)/(39), 03
            ' for (58)/(59), 04 for (78)/(79), 05 for (98)/(99), 06 for (118)/(119), 07 for
            ' (138)/(139), 08 for (148)/(149), 09 for (168)/(169) and 10 for (178)/(179). The
            ' UPDATE writes none of them back, so they keep their stored values.
            strSQL = strSQL & ",tb1.入力フラグ01 as tb1_入力フラグ01"
            strSQL = strSQL & ",tb1.入力フラグ02 as tb1_入力フラグ02"
            strSQL = strSQL & ",tb1.入力フラグ03 as tb1_入力フラグ03"
            strSQL = strSQL & ",tb1.入力フラグ04 as tb1_入力フラグ04"
            strSQL = strSQL & ",tb1.入力フラグ05 as tb1_入力フラグ05"
            strSQL = strSQL & ",tb1.入力フラグ06 as tb1_入力フラグ06"
            strSQL = strSQL & ",tb1.入力フラグ07 as tb1_入力フラグ07"
            strSQL = strSQL & ",tb1.入力フラグ08 as tb1_入力フラグ08"
            strSQL = strSQL & ",tb1.入力フラグ09 as tb1_入力フラグ09"
            strSQL = strSQL & ",tb1.入力フラグ10 as tb1_入力フラグ10"
            ' The same table is read here and updated inside the loop, one row at a time, while
            ' this reader is still open.
            strSQL = strSQL & " from JISY08K7 as tb1"
            ' FiscalYear is wrapped in single quotes and compared as text, while PrefectureNumber
            ' is appended bare through ToString and compared as a number.
            strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
            strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
            ' With gikbn1 = 0 only the row of InsurerNumber is taken. With gikbn1 = 1 every row
            ' whose insurer master SEL is 1 is taken. Any other value matches no row, and the
            ' method returns True without writing anything. In mode 1 a row whose insurer has no
            ' master entry gives a NULL comparison and is skipped.
            strSQL = strSQL & " and  " & _
                              "((tb1.HCD =  " & InsurerNumber.ToString & " " & _
                              " and   " & gikbn1.ToString & " = 0) " & _
                              "or ( " & _
                              "(select SEL from 保険者マスタ where " & _
                              " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & _
                              " and   " & gikbn1.ToString & "= 1)) "
            ' This range applies in both modes, so an InsurerNumber outside 300–887 is never
            ' recalculated even when asked for directly.
            strSQL = strSQL & " and  tb1.HCD between 300 and 887 " '2015/09/02 保険者番号の追加
            ' KBN is compared as the quoted text '7116'. The text read back from the row into KBN1
            ' is then used for every related-sheet lookup.
            strSQL = strSQL & " and  tb1.KBN = '7116' "

            ' The Finally block disposes the reader returned here. The UPDATEs below go through
            ' _database.ExecuteSql while it is still open.
            dataReader = _database.ExecuteSql2(strSQL)

            ' When no row matches, nothing is written and ret still becomes True.
            If dataReader.HasRows Then
                ' Each pass handles one row completely: it reads the inputs, fetches the
                ' related-sheet and rate values, derives the lines, then builds and runs the
                ' UPDATE before the next Read. The query has no ORDER BY, so rows arrive in
                ' whatever order the database returns them.
                While dataReader.Read() = True

                    ' Only the base-rate lookup uses NENDO1; the JISY08KF712 lookups put the raw
                    ' reader value into their filters instead.
                    NENDO1 = dataReader("tb1_NENDO")
                    KBN1 = dataReader("tb1_KBN")

                    ' Columns are converted straight to Decimal, so a NULL here raises an
                    ' exception and ends the run. The UPDATEs for rows before it have already been
                    ' issued.
                    AA7102_J0011 = dataReader("tb1_J0011")
                    ' J0012 feeds (19) and the written J0013. J0015 is deducted in both (18) and
                    ' J0013. J0016 is deducted only in J0013, and J0017 is added only in (19).
                    AA7102_J0012 = dataReader("tb1_J0012")
                    AA7102_J0015 = dataReader("tb1_J0015")
                    AA7102_J0016 = dataReader("tb1_J0016")
                    AA7102_J0017 = dataReader("tb1_J0017")
                    ' Each related-sheet lookup uses the same NENDO, TCD, HCD and KBN as the
                    ' current row. These values go both into the sums (61), (62), (121) and (122)
                    ' and into J0028/J0029, J0048/J0049, J0088/J0089 and J0108/J0109.
                    J1508 = Refer2("JISY08KF712", "J1508", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    J1509 = Refer2("JISY08KF712", "J1509", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' Second block: J0031 less J0035 gives (38), and (39) uses (38) with J0034 and
                    ' J0037. J0032 and J0036 are deducted only in the written J0033.
                    AA7102_J0031 = dataReader("tb1_J0031")
                    AA7102_J0032 = dataReader("tb1_J0032")
                    AA7102_J0034 = dataReader("tb1_J0034")
                    AA7102_J0035 = dataReader("tb1_J0035")
                    AA7102_J0036 = dataReader("tb1_J0036")
                    AA7102_J0037 = dataReader("tb1_J0037")
                    J2508 = Refer2("JISY08KF712", "J2508", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    J2509 = Refer2("JISY08KF712", "J2509", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' Third block, built like the second: (58) comes from J0051 and J0055, and
                    ' (59) from (58), J0054 and J0057. J0053 comes from J0051, J0052, J0055 and
                    ' J0056.
                    AA7102_J0051 = dataReader("tb1_J0051")
                    AA7102_J0052 = dataReader("tb1_J0052")
                    AA7102_J0054 = dataReader("tb1_J0054")
                    AA7102_J0055 = dataReader("tb1_J0055")
                    AA7102_J0056 = dataReader("tb1_J0056")
                    AA7102_J0057 = dataReader("tb1_J0057")
                    ' Fourth block: (78) is J0071 less J0075, and (79) copies J0072. J0076 is used
                    ' only in the written J0073.
                    AA7102_J0071 = dataReader("tb1_J0071")
                    AA7102_J0072 = dataReader("tb1_J0072")
                    AA7102_J0075 = dataReader("tb1_J0075")
                    AA7102_J0076 = dataReader("tb1_J0076")
                    J3508 = Refer2("JISY08KF712", "J3508", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    J3509 = Refer2("JISY08KF712", "J3509", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' Fifth block, the same shape as the fourth: (98) comes from J0091 and J0095,
                    ' (99) from J0092, and J0096 appears only in J0093.
                    AA7102_J0091 = dataReader("tb1_J0091")
                    AA7102_J0092 = dataReader("tb1_J0092")
                    AA7102_J0095 = dataReader("tb1_J0095")
                    AA7102_J0096 = dataReader("tb1_J0096")
                    J4508 = Refer2("JISY08KF712", "J4508", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    J4509 = Refer2("JISY08KF712", "J4509", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' Sixth block, the same shape again: (118) comes from J0111 and J0115, (119)
                    ' from J0112, and J0116 appears only in J0113.
                    AA7102_J0111 = dataReader("tb1_J0111")
                    AA7102_J0112 = dataReader("tb1_J0112")
                    AA7102_J0115 = dataReader("tb1_J0115")
                    AA7102_J0116 = dataReader("tb1_J0116")

                    ' Inputs for the (151)/(152) group: (138) uses J0131 and J0135, and (139) uses
                    ' (138), J0134 and r1. J0132 and J0136 appear only in the written J0133.
                    AA7102_J0131 = dataReader("tb1_J0131")
                    AA7102_J0132 = dataReader("tb1_J0132")
                    AA7102_J0134 = dataReader("tb1_J0134")
                    AA7102_J0135 = dataReader("tb1_J0135")
                    AA7102_J0136 = dataReader("tb1_J0136")
                    ' (148) uses J0141 and J0145, (149) adds J0147 to J0142, and J0146 appears
                    ' only in the written J0143.
                    AA7102_J0141 = dataReader("tb1_J0141")
                    AA7102_J0142 = dataReader("tb1_J0142")
                    AA7102_J0145 = dataReader("tb1_J0145")
                    AA7102_J0146 = dataReader("tb1_J0146")
                    AA7102_J0147 = dataReader("tb1_J0147")

                    ' Inputs for the (181)/(182) group: (168) uses J0161 and J0165, and (169) uses
                    ' (168) and r1. J0162 and J0166 appear only in the written J0163.
                    AA7102_J0161 = dataReader("tb1_J0161")
                    AA7102_J0162 = dataReader("tb1_J0162")
                    AA7102_J0165 = dataReader("tb1_J0165")
                    AA7102_J0166 = dataReader("tb1_J0166")
                    ' (178) uses J0171 and J0175, (179) adds J0177 to J0172, and J0176 appears
                    ' only in the written J0173.
                    AA7102_J0171 = dataReader("tb1_J0171")
                    AA7102_J0172 = dataReader("tb1_J0172")
                    AA7102_J0175 = dataReader("tb1_J0175")
                    AA7102_J0176 = dataReader("tb1_J0176")
                    AA7102_J0177 = dataReader("tb1_J0177")
                    ' 率の取得
                    r1 = Refer2("基礎率", "率", "年度 = '" & NENDO1 & "' And 区分コード = 13", "")


                    '(18)
                    If dataReader("tb1_入力フラグ01") = 0 Then
                        ' Each input flag governs one pair of derived lines. When it is 0 both
                        ' lines are computed from the entered figures. When it is not 0, the
                        ' stored values are kept as entered and still feed the totals below.
                        AA7102_J0018 = AA7102_J0011 - AA7102_J0015
                    Else
                        ' Any flag value other than 0 keeps the stored J0018. The same flag column
                        ' of the same row is tested again for (19), so (18) and (19) always take
                        ' the same branch.
                        AA7102_J0018 = dataReader("tb1_J0018")
                    End If

                    '(19)
                    If dataReader("tb1_入力フラグ01") = 0 Then
                        ' (19) adds J0017 to J0012, while (79), (99) and (119) copy their source
                        ' line without adding anything.
                        AA7102_J0019 = AA7102_J0012 + AA7102_J0017
                    Else
                        ' Kept as stored. It still enters (62), and through it J0192 and the ratio
                        ' J0193.
                        AA7102_J0019 = dataReader("tb1_J0019")
                    End If

                    '(38)
                    If dataReader("tb1_入力フラグ02") = 0 Then
                        ' Example: J0031 = 500 and J0035 = 80 give (38) = 420.
                        AA7102_J0038 = AA7102_J0031 - AA7102_J0035
                    Else
                        ' Kept as stored under flag 02, and still added into (61) and so into
                        ' J0191.
                        AA7102_J0038 = dataReader("tb1_J0038")
                    End If

                    '(39)
                    If dataReader("tb1_入力フラグ02") = 0 Then
                        ' Decimal × 7 / 10 stays Decimal, and ties round away from zero. Example:
                        ' J0038 = 15 gives 10.5, which rounds to 11; then subtract J0034 and add
                        ' J0037. J0038 = −15 gives −11.
                        AA7102_J0039 = _common.Round((AA7102_J0038 * 7 / 10), 0, enmRoundType.ROUND_DOWN) - AA7102_J0034 + AA7102_J0037
                    Else
                        ' Kept as stored; (62) adds it whether it was recomputed or entered.
                        AA7102_J0039 = dataReader("tb1_J0039")
                    End If

                    '(58)
                    If dataReader("tb1_入力フラグ03") = 0 Then
                        ' Example: J0051 = 400 and J0055 = 100 give (58) = 300.
                        AA7102_J0058 = AA7102_J0051 - AA7102_J0055
                    Else
                        ' Kept as stored under flag 03, in the same way flag 02 keeps (38).
                        AA7102_J0058 = dataReader("tb1_J0058")
                    End If

                    '(59)
                    If dataReader("tb1_入力フラグ03") = 0 Then
                        ' Same formula as (39), applied to the third block. Example: (58) = 300,
                        ' J0054 = 20 and J0057 = 5 give 210 − 20 + 5 = 195.
                        AA7102_J0059 = _common.Round((AA7102_J0058 * 7 / 10), 0, enmRoundType.ROUND_DOWN) - AA7102_J0054 + AA7102_J0057
                    Else
                        ' Kept as stored; it is the last term of (62).
                        AA7102_J0059 = dataReader("tb1_J0059")
                    End If

                    '(61)
                    AA7102_J0061 = AA7102_J0018 + J1508 + AA7102_J0038 + J2508 + AA7102_J0058
                    '(62)
                    AA7102_J0062 = AA7102_J0019 + J1509 + AA7102_J0039 + J2509 + AA7102_J0059


                    '(78)
                    If dataReader("tb1_入力フラグ04") = 0 Then
                        ' Flag 04 governs (78) and (79) in the same way as flag 01 does for (18)
                        ' and (19).
                        AA7102_J0078 = AA7102_J0071 - AA7102_J0075
                    Else
                        ' Kept as stored under flag 04; (121) then uses it in place of J0071 −
                        ' J0075.
                        AA7102_J0078 = dataReader("tb1_J0078")
                    End If

                    '(79)
                    If dataReader("tb1_入力フラグ04") = 0 Then
                        ' Copied unchanged from J0072, with no 7/10 factor and no deduction.
                        AA7102_J0079 = AA7102_J0072
                    Else
                        ' Kept as stored; (122) adds it as its first term.
                        AA7102_J0079 = dataReader("tb1_J0079")
                    End If

                    '(98)
                    If dataReader("tb1_入力フラグ05") = 0 Then
                        ' Example: J0091 = 900 and J0095 = 150 give (98) = 750.
                        AA7102_J0098 = AA7102_J0091 - AA7102_J0095
                    Else
                        AA7102_J0098 = dataReader("tb1_J0098")
                    End If

                    '(99)
                    If dataReader("tb1_入力フラグ05") = 0 Then
                        ' Example: J0092 = 120 gives (99) = 120, which is then added into (122).
                        AA7102_J0099 = AA7102_J0092
                    Else
                        ' Kept as stored under flag 05.
                        AA7102_J0099 = dataReader("tb1_J0099")
                    End If

                    '(118)
                    If dataReader("tb1_入力フラグ06") = 0 Then
                        ' Example: J0111 = 300 and J0115 = 300 give (118) = 0, which adds nothing
                        ' to (121).
                        AA7102_J0118 = AA7102_J0111 - AA7102_J0115
                    Else
                        AA7102_J0118 = dataReader("tb1_J0118")
                    End If

                    '(119)
                    If dataReader("tb1_入力フラグ06") = 0 Then
                        ' (119) takes J0112 with nothing added or deducted.
                        AA7102_J0119 = AA7102_J0112
                    Else
                        ' Kept as stored under flag 06.
                        AA7102_J0119 = dataReader("tb1_J0119")
                    End If

                    '(121)
                    AA7102_J0121 = AA7102_J0078 + J3508 + AA7102_J0098 + J4508 + AA7102_J0118
                    '(122)
                    AA7102_J0122 = AA7102_J0079 + J3509 + AA7102_J0099 + J4509 + AA7102_J0119

                    '(138)
                    If dataReader("tb1_入力フラグ07") = 0 Then
                        ' Example: J0131 = 2000 and J0135 = 500 give (138) = 1500.
                        AA7102_J0138 = AA7102_J0131 - AA7102_J0135
                    Else
                        ' Flag 07 also keeps (139), so both lines come from storage and none of
                        ' the formulas in this group run for this row.
                        AA7102_J0138 = dataReader("tb1_J0138")
                    End If

                    '(139)
                    If dataReader("tb1_入力フラグ07") = 0 Then
                        ' Each part is rounded on its own before being added. Example: J0138 =
                        ' 1005, J0134 = 200, r1 = 0.1 give round(703.5) = 704, then 704 − 200 =
                        ' 504, plus round(100.5) = 101, so 605.
                        AA7102_J0139 = (_common.Round((AA7102_J0138 * 7 / 10), 0, enmRoundType.ROUND_DOWN) - AA7102_J0134) + _common.Round(AA7102_J0138 * r1, 0, enmRoundType.ROUND_DOWN)
                    Else
                        ' Kept as stored; (152) adds it to (149).
                        AA7102_J0139 = dataReader("tb1_J0139")
                    End If

                    '(148)
                    If dataReader("tb1_入力フラグ08") = 0 Then
                        ' Flag 08 governs the second half of the (151)/(152) group; (138)/(139)
                        ' use flag 07.
                        AA7102_J0148 = AA7102_J0141 - AA7102_J0145
                    Else
                        ' Kept as stored under flag 08; (151) adds it to (138).
                        AA7102_J0148 = dataReader("tb1_J0148")
                    End If

                    '(149)
                    If dataReader("tb1_入力フラグ08") = 0 Then
                        ' Example: J0142 = 300 and J0147 = 40 give (149) = 340.
                        AA7102_J0149 = AA7102_J0142 + AA7102_J0147
                    Else
                        ' Kept as stored under flag 08.
                        AA7102_J0149 = dataReader("tb1_J0149")
                    End If

                    '(151)
                    AA7102_J0151 = AA7102_J0138 + AA7102_J0148
                    '(152)
                    AA7102_J0152 = AA7102_J0139 + AA7102_J0149

                    '(168)
                    If dataReader("tb1_入力フラグ09") = 0 Then
                        ' Example: J0161 = 1200 and J0165 = 200 give (168) = 1000.
                        AA7102_J0168 = AA7102_J0161 - AA7102_J0165
                    Else
                        ' Kept as stored under flag 09; (169) is then kept as well rather than
                        ' derived from this value.
                        AA7102_J0168 = dataReader("tb1_J0168")
                    End If

                    '(169)
                    If dataReader("tb1_入力フラグ09") = 0 Then
                        ' 0.7 is a Double literal, so this product is computed in Double, not
                        ' Decimal as the 7/10 lines are. It is rounded once over the combined
                        ' factor, unlike (139), which rounds the 7/10 part and the r1 part
                        ' separately. Example: J0168 = 1005 and r1 = 0.1 give 1005 × 0.8 = 804.
                        AA7102_J0169 = _common.Round(AA7102_J0168 * (0.7 + r1), 0, enmRoundType.ROUND_DOWN)
                    Else
                        ' Kept as stored; (182) adds it to (179).
                        AA7102_J0169 = dataReader("tb1_J0169")
                    End If

                    '(178)
                    If dataReader("tb1_入力フラグ10") = 0 Then
                        ' Flag 10 governs the second half of the (181)/(182) group; (168)/(169)
                        ' use flag 09.
                        AA7102_J0178 = AA7102_J0171 - AA7102_J0175
                    Else
                        ' Kept as stored under flag 10.
                        AA7102_J0178 = dataReader("tb1_J0178")
                    End If

                    '(179)
                    If dataReader("tb1_入力フラグ10") = 0 Then
                        ' Example: J0172 = 250 and J0177 = 30 give (179) = 280.
                        AA7102_J0179 = AA7102_J0172 + AA7102_J0177
                    Else
                        ' Kept as stored under flag 10.
                        AA7102_J0179 = dataReader("tb1_J0179")
                    End If

                    '(181)
                    AA7102_J0181 = AA7102_J0168 + AA7102_J0178
                    '(182)
                    AA7102_J0182 = AA7102_J0169 + AA7102_J0179

                    '(191)
                    AA7102_J0191 = AA7102_J0061 + AA7102_J0121 + AA7102_J0151 + AA7102_J0181
                    '(192)
                    AA7102_J0192 = AA7102_J0062 + AA7102_J0122 + AA7102_J0152 + AA7102_J0182

                    '(193)
                    If AA7102_J0191 = 0 Then
                        ' A zero total gives a ratio of 0 instead of dividing by zero. A negative
                        ' total still divides.
                        AA7102_J0193 = 0
                    Else
                        ' The ratio is kept to 8 places with banker's rounding, so a tie goes to
                        ' the even digit. Example: J0192 = 2 and J0191 = 3 give 0.66666667.
                        AA7102_J0193 = _common.Round(AA7102_J0192 / AA7102_J0191, 8, enmRoundType.ROUND_OFF)
                    End If

                    ' Columns are assigned in ascending column number. The statement ends with the
                    ' WHERE clause added after J0193.
                    strUpdateSQL = "UPDATE JISY08K7 SET "

                    ' J0001 is overwritten with the base rate looked up for this row's year on
                    ' every run; the stored J0001 read above is not used.
                    strUpdateSQL = strUpdateSQL & " J0001 =  " & r1

                    ' The & operator binds looser than minus, so the difference is computed before
                    ' it is appended. Example: J0011 = 1000, J0012 = 200, J0015 = 100 and J0016 =
                    ' 50 give J0013 = 650. No input flag gates this line, so it is recalculated
                    ' even when flag 01 is set.
                    strUpdateSQL = strUpdateSQL & ",J0013 =  " & AA7102_J0011 - AA7102_J0012 - AA7102_J0015 - AA7102_J0016

                    ' Written as held in the variable, so a value kept by flag 01 is written back
                    ' unchanged.
                    strUpdateSQL = strUpdateSQL & ",J0018 =  " & AA7102_J0018

                    ' Same as J0018: either the derived J0012 + J0017 or the stored value,
                    ' depending on flag 01.
                    strUpdateSQL = strUpdateSQL & ",J0019 =  " & AA7102_J0019

                    ' J0021 to J0027 are copied from the related sheet only at write time and take
                    ' no part in the sums. The mapping is not sequential: J0024 comes from J1311,
                    ' and J0025 to J0027 come from J1504 to J1506.
                    strUpdateSQL = strUpdateSQL & ",J0021 =  " & Refer2("JISY08KF712", "J1501", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' Each of these lookups is its own Refer2 call with the same filter as J1508,
                    ' so the block issues one query per column on every row.
                    strUpdateSQL = strUpdateSQL & ",J0022 =  " & Refer2("JISY08KF712", "J1502", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0023 =  " & Refer2("JISY08KF712", "J1503", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0024 =  " & Refer2("JISY08KF712", "J1311", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0025 =  " & Refer2("JISY08KF712", "J1504", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0026 =  " & Refer2("JISY08KF712", "J1505", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0027 =  " & Refer2("JISY08KF712", "J1506", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' Reuses the values read before the sums, so the written J0028 and J0029 match
                    ' what went into (61) and (62).
                    strUpdateSQL = strUpdateSQL & ",J0028 =  " & J1508
                    strUpdateSQL = strUpdateSQL & ",J0029 =  " & J1509

                    ' Not gated by flag 02. Example: J0031 = 500, J0032 = 100, J0035 = 80 and
                    ' J0036 = 20 give J0033 = 300.
                    strUpdateSQL = strUpdateSQL & ",J0033 =  " & AA7102_J0031 - AA7102_J0032 - AA7102_J0035 - AA7102_J0036
                    ' (38) and (39) are written as held, so values kept by flag 02 go back
                    ' unchanged.
                    strUpdateSQL = strUpdateSQL & ",J0038 =  " & AA7102_J0038
                    strUpdateSQL = strUpdateSQL & ",J0039 =  " & AA7102_J0039

                    ' The same mapping as the first block applies here: J0044 comes from J2311,
                    ' and J0045 to J0047 come from J2504 to J2506.
                    strUpdateSQL = strUpdateSQL & ",J0041 =  " & Refer2("JISY08KF712", "J2501", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0042 =  " & Refer2("JISY08KF712", "J2502", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0043 =  " & Refer2("JISY08KF712", "J2503", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0044 =  " & Refer2("JISY08KF712", "J2311", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0045 =  " & Refer2("JISY08KF712", "J2504", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0046 =  " & Refer2("JISY08KF712", "J2505", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0047 =  " & Refer2("JISY08KF712", "J2506", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' These are the same J2508 and J2509 values that were added into (61) and (62)
                    ' above.
                    strUpdateSQL = strUpdateSQL & ",J0048 =  " & J2508
                    strUpdateSQL = strUpdateSQL & ",J0049 =  " & J2509

                    ' Example: J0051 = 400, J0052 = 50, J0055 = 100 and J0056 = 0 give J0053 =
                    ' 250.
                    strUpdateSQL = strUpdateSQL & ",J0053 =  " & AA7102_J0051 - AA7102_J0052 - AA7102_J0055 - AA7102_J0056
                    strUpdateSQL = strUpdateSQL & ",J0058 =  " & AA7102_J0058
                    strUpdateSQL = strUpdateSQL & ",J0059 =  " & AA7102_J0059
                    ' The subtotals are written from the variables, so they agree with what (191)
                    ' and (192) were summed from.
                    strUpdateSQL = strUpdateSQL & ",J0061 =  " & AA7102_J0061
                    strUpdateSQL = strUpdateSQL & ",J0062 =  " & AA7102_J0062
                    ' Always reset to 0, whatever was stored.
                    strUpdateSQL = strUpdateSQL & ",J0063 =  " & 0

                    ' Not gated by flag 04. Example: J0071 = 600, J0072 = 100, J0075 = 50 and
                    ' J0076 = 50 give J0073 = 400.
                    strUpdateSQL = strUpdateSQL & ",J0073 =  " & AA7102_J0071 - AA7102_J0072 - AA7102_J0075 - AA7102_J0076
                    strUpdateSQL = strUpdateSQL & ",J0078 =  " & AA7102_J0078
                    strUpdateSQL = strUpdateSQL & ",J0079 =  " & AA7102_J0079

                    ' This block has no column for J0084, so J0085 and J0086 take J3504 and J3505.
                    strUpdateSQL = strUpdateSQL & ",J0081 =  " & Refer2("JISY08KF712", "J3501", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0082 =  " & Refer2("JISY08KF712", "J3502", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0083 =  " & Refer2("JISY08KF712", "J3503", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0085 =  " & Refer2("JISY08KF712", "J3504", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0086 =  " & Refer2("JISY08KF712", "J3505", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' These are the same J3508 and J3509 values that were added into (121) and
                    ' (122) above.
                    strUpdateSQL = strUpdateSQL & ",J0088 =  " & J3508
                    strUpdateSQL = strUpdateSQL & ",J0089 =  " & J3509

                    ' Example: J0091 = 900, J0092 = 120, J0095 = 150 and J0096 = 30 give J0093 =
                    ' 600.
                    strUpdateSQL = strUpdateSQL & ",J0093 =  " & AA7102_J0091 - AA7102_J0092 - AA7102_J0095 - AA7102_J0096
                    strUpdateSQL = strUpdateSQL & ",J0098 =  " & AA7102_J0098
                    strUpdateSQL = strUpdateSQL & ",J0099 =  " & AA7102_J0099

                    ' Same layout as the previous block: J0105 and J0106 take J4504 and J4505.
                    strUpdateSQL = strUpdateSQL & ",J0101 =  " & Refer2("JISY08KF712", "J4501", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0102 =  " & Refer2("JISY08KF712", "J4502", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0103 =  " & Refer2("JISY08KF712", "J4503", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0105 =  " & Refer2("JISY08KF712", "J4504", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    strUpdateSQL = strUpdateSQL & ",J0106 =  " & Refer2("JISY08KF712", "J4505", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "KBN" & " = '" & KBN1 & "'", "")
                    ' J4508 and J4509 are written as they were added into (121) and (122), so the
                    ' stored parts match the stored subtotal.
                    strUpdateSQL = strUpdateSQL & ",J0108 =  " & J4508
                    strUpdateSQL = strUpdateSQL & ",J0109 =  " & J4509

                    ' Example: J0111 = 300, J0112 = 40, J0115 = 60 and J0116 = 0 give J0113 = 200.
                    strUpdateSQL = strUpdateSQL & ",J0113 =  " & AA7102_J0111 - AA7102_J0112 - AA7102_J0115 - AA7102_J0116
                    strUpdateSQL = strUpdateSQL & ",J0118 =  " & AA7102_J0118
                    strUpdateSQL = strUpdateSQL & ",J0119 =  " & AA7102_J0119

                    ' Written from the (121) and (122) variables, matching what went into J0191
                    ' and J0192.
                    strUpdateSQL = strUpdateSQL & ",J0121 =  " & AA7102_J0121
                    strUpdateSQL = strUpdateSQL & ",J0122 =  " & AA7102_J0122
                    ' Always reset to 0, like J0063.
                    strUpdateSQL = strUpdateSQL & ",J0123 =  " & 0

                    ' The (151)/(152) and (181)/(182) groups take nothing from JISY08KF712; every
                    ' term comes from this row's own columns. Example: J0131 = 2000, J0132 = 300,
                    ' J0135 = 500 and J0136 = 100 give J0133 = 1100.
                    strUpdateSQL = strUpdateSQL & ",J0133 =  " & AA7102_J0131 - AA7102_J0132 - AA7102_J0135 - AA7102_J0136
                    strUpdateSQL = strUpdateSQL & ",J0138 =  " & AA7102_J0138
                    strUpdateSQL = strUpdateSQL & ",J0139 =  " & AA7102_J0139

                    ' Example: J0141 = 800, J0142 = 300, J0145 = 100 and J0146 = 50 give J0143 =
                    ' 350.
                    strUpdateSQL = strUpdateSQL & ",J0143 =  " & AA7102_J0141 - AA7102_J0142 - AA7102_J0145 - AA7102_J0146
                    strUpdateSQL = strUpdateSQL & ",J0148 =  " & AA7102_J0148
                    strUpdateSQL = strUpdateSQL & ",J0149 =  " & AA7102_J0149

                    ' Repeats the formula of (151) and (152) instead of writing the variables. If
                    ' either is changed, the other must match, or J0191 and J0192 will disagree
                    ' with the stored subtotals.
                    strUpdateSQL = strUpdateSQL & ",J0151 =  " & AA7102_J0138 + AA7102_J0148
                    strUpdateSQL = strUpdateSQL & ",J0152 =  " & AA7102_J0139 + AA7102_J0149

                    ' Example: J0161 = 1200, J0162 = 100, J0165 = 200 and J0166 = 0 give J0163 =
                    ' 900.
                    strUpdateSQL = strUpdateSQL & ",J0163 =  " & AA7102_J0161 - AA7102_J0162 - AA7102_J0165 - AA7102_J0166
                    strUpdateSQL = strUpdateSQL & ",J0168 =  " & AA7102_J0168
                    strUpdateSQL = strUpdateSQL & ",J0169 =  " & AA7102_J0169

                    ' Example: J0171 = 700, J0172 = 250, J0175 = 50 and J0176 = 0 give J0173 =
                    ' 400.
                    strUpdateSQL = strUpdateSQL & ",J0173 =  " & AA7102_J0171 - AA7102_J0172 - AA7102_J0175 - AA7102_J0176
                    strUpdateSQL = strUpdateSQL & ",J0178 =  " & AA7102_J0178
                    strUpdateSQL = strUpdateSQL & ",J0179 =  " & AA7102_J0179

                    ' Same duplication as J0151/J0152, here for (181) and (182).
                    strUpdateSQL = strUpdateSQL & ",J0181 =  " & AA7102_J0168 + AA7102_J0178
                    strUpdateSQL = strUpdateSQL & ",J0182 =  " & AA7102_J0169 + AA7102_J0179

                    ' These totals are built from the variables, including the flag-kept values of
                    ' (18) to (179), so a manual override flows into the total and the ratio.
                    strUpdateSQL = strUpdateSQL & ",J0191 =  " & AA7102_J0191
                    ' J0192 sums (62), (122), (152) and (182). With those at 70, 80, 90 and 60 it
                    ' is 300, and with J0191 = 1000 the ratio J0193 becomes 0.3.
                    strUpdateSQL = strUpdateSQL & ",J0192 =  " & AA7102_J0192
                    ' Written exactly as computed above: 0 when J0191 is 0, otherwise the ratio
                    ' kept to 8 places.
                    strUpdateSQL = strUpdateSQL & ",J0193 =  " & AA7102_J0193


                    ' Keyed by the primary key of the row just read, so each UPDATE changes
                    ' exactly that row.
                    strUpdateSQL = strUpdateSQL & " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"
                    ' Runs this row's UPDATE before the next Read. An exception here ends the loop
                    ' and goes to the Catch.
                    _database.ExecuteSql(strUpdateSQL)
                End While
            End If

            ' Reached both after the last row has been written and when HasRows is False.
            ret = True

        Catch ex As Exception
            ' The method name is prefixed and the original exception is kept as the inner
            ' exception.
            Throw New Exception("J070116更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

        ' The Catch always throws, so this line only returns the True set above.
        Return ret

    End Function

End Class
