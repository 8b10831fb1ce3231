' Recomputes a block of derived J-columns for every JISY06 row that matches the current fiscal
' year, prefecture and insurer selection, and writes them back to the same row by its key. The
' select picks the candidate rows. gikbn1 decides whether that means one insurer or every insurer
' flagged in 保険者マスタ. For each row, a series of Refer2 lookups against JISNB, JISNC11 and JISNC2,
' all keyed by that row's NENDO, TCD and HCD, is combined with values read from the row itself.
' The results are copied or subtracted into one UPDATE per row. Because Option Strict Off is set,
' the reader's Object values convert implicitly to Decimal, and Decimals concatenate straight into
' the SQL text.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J05:一般他共済組合
    ''' </summary>
    Public Function J05更(gikbn1 As Int32) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if the
        ' query call throws before assigning it.
        Dim myReader As OdbcDataReader = Nothing
        ' Becomes True only after the loop finishes, and any failure is rethrown from the Catch,
        ' so the method either returns True or throws; it never returns False.
        Dim swRtn As Boolean = False
        ' The select list is built by concatenation from "select ", so the first column fragment
        ' has no leading comma and every later one must start with one.
        Dim sqlStr As String = "select "
        Dim wUpdate As String

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only through those
        ' aliases, so renaming an alias here means changing the matching myReader lookup below.
        sqlStr += " tb1.PKSEQ as tb1_PKSEQ"
        sqlStr += ",tb1.NENDO as tb1_NENDO"
        sqlStr += ",tb1.TUKI as tb1_TUKI"
        sqlStr += ",tb1.TCD as tb1_TCD"
        sqlStr += ",tb1.HCD as tb1_HCD"
        sqlStr += ",tb1.DIV as tb1_DIV"
        sqlStr += ",tb1.CHKKEY as tb1_CHKKEY"
        sqlStr += ",tb1.J0011 as tb1_J0011"
        sqlStr += ",tb1.J0012 as tb1_J0012"
        sqlStr += ",tb1.J0013 as tb1_J0013"
        sqlStr += ",tb1.J0016 as tb1_J0016"
        sqlStr += ",tb1.J0021 as tb1_J0021"
        sqlStr += ",tb1.J0022 as tb1_J0022"
        sqlStr += ",tb1.J0023 as tb1_J0023"
        sqlStr += ",tb1.J0026 as tb1_J0026"
        sqlStr += ",tb1.J0032 as tb1_J0032"
        sqlStr += ",tb1.J0042 as tb1_J0042"
        sqlStr += ",tb1.J0051 as tb1_J0051"
        sqlStr += ",tb1.J0052 as tb1_J0052"
        sqlStr += ",tb1.J0053 as tb1_J0053"
        sqlStr += ",tb1.J0056 as tb1_J0056"
        sqlStr += ",tb1.J0061 as tb1_J0061"
        sqlStr += ",tb1.J0062 as tb1_J0062"
        sqlStr += ",tb1.J0063 as tb1_J0063"
        sqlStr += ",tb1.J0066 as tb1_J0066"
        sqlStr += ",tb1.J0071 as tb1_J0071"
        sqlStr += ",tb1.J0072 as tb1_J0072"
        sqlStr += ",tb1.J0073 as tb1_J0073"
        sqlStr += ",tb1.J0076 as tb1_J0076"
        sqlStr += ",tb1.J0081 as tb1_J0081"
        sqlStr += ",tb1.J0082 as tb1_J0082"
        sqlStr += ",tb1.J0083 as tb1_J0083"
        sqlStr += ",tb1.J0086 as tb1_J0086"
        sqlStr += ",tb1.J0091 as tb1_J0091"
        sqlStr += ",tb1.J0092 as tb1_J0092"
        sqlStr += ",tb1.J0093 as tb1_J0093"
        sqlStr += ",tb1.J0096 as tb1_J0096"
        sqlStr += ",tb1.J0101 as tb1_J0101"
        sqlStr += ",tb1.J0102 as tb1_J0102"
        sqlStr += ",tb1.J0103 as tb1_J0103"
        sqlStr += ",tb1.J0106 as tb1_J0106"
        sqlStr += ",tb1.J0111 as tb1_J0111"
        sqlStr += ",tb1.J0112 as tb1_J0112"
        sqlStr += ",tb1.J0113 as tb1_J0113"
        sqlStr += ",tb1.J0114 as tb1_J0114"
        sqlStr += ",tb1.J0115 as tb1_J0115"

        ' Of this second block, the loop reads J0171, J0174, J0175, J0181, J0184, J0185, J0191,
        ' J0194, J0195, J0201, J0204 and J0205 from the row; the others are only overwritten by
        ' the UPDATE.
        sqlStr += ",tb1.J0121 as tb1_J0121"
        sqlStr += ",tb1.J0122 as tb1_J0122"
        sqlStr += ",tb1.J0123 as tb1_J0123"
        sqlStr += ",tb1.J0124 as tb1_J0124"
        sqlStr += ",tb1.J0125 as tb1_J0125"
        sqlStr += ",tb1.J0132 as tb1_J0132"
        sqlStr += ",tb1.J0142 as tb1_J0142"
        sqlStr += ",tb1.J0151 as tb1_J0151"
        sqlStr += ",tb1.J0152 as tb1_J0152"
        sqlStr += ",tb1.J0153 as tb1_J0153"
        sqlStr += ",tb1.J0154 as tb1_J0154"
        sqlStr += ",tb1.J0155 as tb1_J0155"
        sqlStr += ",tb1.J0161 as tb1_J0161"
        sqlStr += ",tb1.J0162 as tb1_J0162"
        sqlStr += ",tb1.J0163 as tb1_J0163"
        sqlStr += ",tb1.J0164 as tb1_J0164"
        sqlStr += ",tb1.J0165 as tb1_J0165"
        sqlStr += ",tb1.J0171 as tb1_J0171"
        sqlStr += ",tb1.J0172 as tb1_J0172"
        sqlStr += ",tb1.J0173 as tb1_J0173"
        sqlStr += ",tb1.J0174 as tb1_J0174"
        sqlStr += ",tb1.J0175 as tb1_J0175"
        sqlStr += ",tb1.J0181 as tb1_J0181"
        sqlStr += ",tb1.J0182 as tb1_J0182"
        sqlStr += ",tb1.J0183 as tb1_J0183"
        sqlStr += ",tb1.J0184 as tb1_J0184"
        sqlStr += ",tb1.J0185 as tb1_J0185"
        sqlStr += ",tb1.J0191 as tb1_J0191"
        sqlStr += ",tb1.J0192 as tb1_J0192"
        sqlStr += ",tb1.J0193 as tb1_J0193"
        sqlStr += ",tb1.J0194 as tb1_J0194"
        sqlStr += ",tb1.J0195 as tb1_J0195"
        sqlStr += ",tb1.J0201 as tb1_J0201"
        sqlStr += ",tb1.J0202 as tb1_J0202"
        sqlStr += ",tb1.J0203 as tb1_J0203"
        sqlStr += ",tb1.J0204 as tb1_J0204"
        sqlStr += ",tb1.J0205 as tb1_J0205"

        sqlStr += " from JISY06 as tb1"

        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        ' gikbn1 is spliced in as a literal and so selects a branch. With 0, the text reads
        ' "(tb1.HCD = n and 0 = 0) or (... and 0= 1)", which keeps only the InsurerNumber row.
        ' With 1, only the subquery branch can hold, which keeps every HCD whose 保険者マスタ SEL is 1.
        ' Any other value satisfies neither branch, so nothing matches and the method returns True
        ' without updating anything. HCD is limited to 1 through 299, and DIV must be 0.
        sqlStr += " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" &
                  " " & " and  tb1.TCD = " & " " & PrefectureNumber.ToString() &
                  " " & " and  (" &
                       "(tb1.HCD = " & " " & InsurerNumber.ToString() & " " & " and " &
                        "  " & gikbn1.ToString() & " = 0)" &
                           " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD" &
                           "  and  HCD = tb1.HCD)" &
                            "  = 1" &
                        "  and   " & gikbn1.ToString() & "= 1))" &
                  " " & " and  tb1.HCD between 001 and 299 " &
                  " " & " and  tb1.DIV = 00 "

        Try
            ' ExecuteSql2 supplies the reader that drives the loop; the per-row UPDATEs are issued
            ' through ExecuteSql while this reader is still open.
            myReader = _database.ExecuteSql2(sqlStr)

            ' An empty result skips the loop entirely and still reaches swRtn = True.
            If myReader.HasRows Then
                ' Each iteration handles one JISY06 row on its own. Its row values come from the
                ' reader, so they are the values from before this method changed the row, and the
                ' row is rewritten by PKSEQ at the end of the iteration.
                While myReader.Read
                    ' 得喪区分 J1011
                    Dim wI10011 As Decimal = Refer2("JISNC11",
                                                    "J1011",
                                                    "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                            " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                         " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' 被 年月数　-「１」
                    Dim wI10012 As Decimal = Refer2("JISNB",
                                                    "J0011",
                                                    "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                        " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' 料率
                    Dim wI10013 As Decimal = Refer2("JISNC11",
                                                          "J1013+J1033",
                                                          "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                          " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                          " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                                    "")
                    ' Like the lookups above, each Refer2 call passes a table, a column or a sum
                    ' of columns, and a condition on the current row's NENDO, TCD and HCD. A
                    ' summed form such as "J1016+J1036" is received as a single Decimal for one
                    ' target column.
                    Dim wI10016 As Decimal = Refer2("JISNC11",
                                                          "J1016+J1036",
                                                          "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                          " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                          " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                                    "")
                    ' Feeds J0021 directly, and feeds J0061 after the row's J0091-group
                    ' counterpart J0101 (wI20101) is subtracted.
                    Dim wI10061 As Decimal = Refer2("JISNC11",
                                                          "J1061+J1081",
                                                          "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                          " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                          " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    '被 介２　１　～ １２　月
                    Dim wI20021 As Decimal = Refer2("JISNB",
                                                    "J0021+J0041",
                                                    "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    '料率
                    Dim wI20063 As Decimal = Refer2("JISNC11",
                                                          "J1063+J1083",
                                                          "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                          " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                          " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                                    "")
                    ' Together with wI20021 and wI20063 above, this completes the J002x targets:
                    ' it is written to J0026, and to J0066 after the row's J0106 is subtracted.
                    Dim wI20066 As Decimal = Refer2("JISNC11",
                                                          "J1066+J1086",
                                                          "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                          " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                          " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                                    "")
                    ' 繰入額（被保険者負担）年額
                    Dim wI20076 As Decimal = myReader("tb1_J0071")
                    ' 月数　介護　で計算する
                    Dim wI20013 As Decimal = Refer2("JISNB",
                                                   "J0013+J0014",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' wI20081 and wI20082 are raw JISY06 values (J0076 and J0081). Under late
                    ' binding, a DBNull in such a column fails the Decimal conversion, and the
                    ' Catch below rewraps that exception.
                    Dim wI20081 As Decimal = myReader("tb1_J0076")
                    Dim wI20082 As Decimal = myReader("tb1_J0081")

                    ' Adds J0023, J0024, J0043 and J0044 from JISNB. The result becomes the new
                    ' J0082 and is subtracted from J0081 to give J0083.
                    Dim wI20023 As Decimal = Refer2("JISNB",
                                                    "J0023+J0024+J0043+J0044",
                                                    "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                     " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                         " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    ' J0091 acts as a group total: J0092 (the JISNB J0015 lookup) and J0096 are
                    ' taken from it for J0093, and it is also subtracted from wI10011 for J0051.
                    Dim wI20086 As Decimal = myReader("tb1_J0086")
                    Dim wI20091 As Decimal = myReader("tb1_J0091")
                    '料率
                    Dim wI20015 As Decimal = Refer2("JISNB",
                                                   "J0015",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' wI20096 (the row's J0096) is subtracted in three places below: in wJ0013, in
                    ' J0056 and in J0093.
                    Dim wI20096 As Decimal = myReader("tb1_J0096")
                    Dim wI20101 As Decimal = myReader("tb1_J0101")

                    ' wI20025 is written to J0102 and is subtracted in J0062, J0103 and wJ0023,
                    ' paired with the row's J0101 and J0106.
                    Dim wI20025 As Decimal = Refer2("JISNB",
                                                    "J0025+J0045",
                                                    "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' J0106 closes the J010x group; with J0101 and wI20025 it gives J0103 and
                    ' wJ0023, and on its own it is subtracted for J0066.
                    Dim wI20106 As Decimal = myReader("tb1_J0106")

                    '子月数　育児　（総括表２枚目）
                    Dim wI20311 As Decimal = Refer2("JISNC2",
                                                   "J0031",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' 被
                    Dim wI20311_2 As Decimal = Refer2("JISNC2",
                                                   "J0011",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                   " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                    " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                              "")

                    '子月数　
                    Dim wI20312_1 As Decimal = Refer2("JISNC2",
                                                   "J0033",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    '子月数　前納　（総括表２枚目）
                    Dim wI20312_2 As Decimal = Refer2("JISNC2",
                                                   "J0034",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' 料率
                    Dim wI20312_3 As Decimal = Refer2("JISNC2",
                                                   "J0035",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    ' 被
                    Dim wI20322 As Decimal = Refer2("JISNC2",
                                                   "J0041",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' Unlike the JISNB value of the same suffix, wI20024 comes from JISNC2 J0021.
                    ' It lands in J0122, and J0162 is this value minus JISNC2 J0025 (wI40043).
                    Dim wI20024 As Decimal = Refer2("JISNC2",
                                                   "J0021",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    '被　介護ー前納　（総括表２枚目）
                    '月数
                    Dim wI20323 As Decimal = Refer2("JISNC2",
                                                   "J0043",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    ' 料率
                    Dim wI20324 As Decimal = Refer2("JISNC2",
                                                   "J0044",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' 被　後　期　（総括表２枚目）
                    Dim wI20325 As Decimal = Refer2("JISNC2",
                                                   "J0045",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")
                    ' From here, raw JISY06 values (J0171 to J0205) mix with JISNC2 lookups. In
                    ' each five-column group J01n1 to J01n5, x1 is read as the total, x2 is
                    ' replaced by a lookup, x3 is recomputed, and x4 and x5 are read as
                    ' deductions.
                    Dim wI40011 As Decimal = myReader("tb1_J0171")
                    ' The JISNC2 sum J0013+J0014 becomes the new J0172 and is subtracted from
                    ' J0171 in J0173.
                    Dim wI40013 As Decimal = Refer2("JISNC2",
                                                   "J0013+J0014",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    ' J0174 and J0175 are the two deductions of the J017x group and are used only
                    ' in J0173.
                    Dim wI40018 As Decimal = myReader("tb1_J0174")
                    Dim wI40019 As Decimal = myReader("tb1_J0175")

                    Dim wI40021 As Decimal = myReader("tb1_J0181")

                    ' The JISNC2 sum J0023+J0024 becomes J0182 and is subtracted from J0181 in
                    ' J0183.
                    Dim wI40023 As Decimal = Refer2("JISNC2",
                                                   "J0023+J0024",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    ' J0184 and J0185 are the J018x deductions and are used only in J0183.
                    Dim wI40024 As Decimal = myReader("tb1_J0184")
                    Dim wI40025 As Decimal = myReader("tb1_J0185")

                    Dim wI40031 As Decimal = myReader("tb1_J0191")

                    ' wI40033 is used twice: as the new J0192, and as the amount taken off
                    ' wI20311_2 for J0152.
                    Dim wI40033 As Decimal = Refer2("JISNC2",
                                                   "J0015",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    Dim wI40034 As Decimal = myReader("tb1_J0194")
                    Dim wI40035 As Decimal = myReader("tb1_J0195")

                    Dim wI40041 As Decimal = myReader("tb1_J0201")

                    ' wI40043 becomes J0202 and is also taken off wI20024 for J0162.
                    Dim wI40043 As Decimal = Refer2("JISNC2",
                                                   "J0025",
                                                   "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                    " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                     " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                               "")

                    Dim wI40044 As Decimal = myReader("tb1_J0204")
                    Dim wI40045 As Decimal = myReader("tb1_J0205")

                    ' wJ0013 and wJ0023 are the remainders of the J009x and J010x groups; the same
                    ' expressions are written again as J0093 and J0103. For example, wI20091 =
                    ' 800, wI20015 = 300 and wI20096 = 100 give wJ0013 = 400, and with wI10013 =
                    ' 1000, J0053 becomes 600.
                    Dim wJ0013 As Decimal = (wI20091 - wI20015 - wI20096)
                    Dim wJ0023 As Decimal = (wI20101 - wI20025 - wI20106)

                    ' These are the four-term remainders of the J019x and J020x groups, matching
                    ' the values written to J0193 and J0203 and subtracted in J0153 and J0163. For
                    ' example, J0191 = 900, lookup 200, J0194 = 50 and J0195 = 150 give wJ0033 =
                    ' 500.
                    Dim wJ0033 As Decimal = (wI40031 - wI40033 - wI40034 - wI40035)
                    Dim wJ0043 As Decimal = (wI40041 - wI40043 - wI40044 - wI40045)

                    'UPDATE
                    wUpdate = "UPDATE JISY06 SET "
                    ' Decimals are appended as bare numeric literals. In this SET list, the first
                    ' assignment has no comma and every later one starts with one. Columns not
                    ' named here keep their stored values.
                    wUpdate &= " J0011 =  " & wI10011
                    wUpdate &= ",J0012 =  " & wI10012
                    wUpdate &= ",J0013 =  " & wI10013
                    wUpdate &= ",J0016 =  " & wI10016

                    ' The J002x targets take the JISNC11 and JISNB figures from above unchanged.
                    wUpdate &= ",J0021 =  " & wI10061
                    wUpdate &= ",J0022 =  " & wI20021
                    wUpdate &= ",J0023 =  " & wI20063
                    wUpdate &= ",J0026 =  " & wI20066

                    ' J0032 and J0042 are set from inline lookups rather than stored variables, so
                    ' nothing else in the iteration uses these values.
                    wUpdate &= ",J0032 =  " & Refer2(
                              "JISNB",
                               "J0012",
                               "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                 " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                 ""
                               )
                    wUpdate &= ",J0042 =  " & Refer2(
                              "JISNB",
                              "J0022+J0042",
                              "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                               " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                " And " & "HCD" & " = " & myReader("tb1_HCD"),
                           ""
                                                    )

                    ' J0051 to J0066 subtract the row's J009x and J010x figures, or their
                    ' remainders, from the lookup figures by position. For example, J0051 is
                    ' JISNC11 J1011 minus the row's J0091, and J0052 is JISNB J0011 minus JISNB
                    ' J0015.
                    wUpdate &= ",J0051 =  " & (wI10011 - wI20091)

                    wUpdate &= ",J0052 =  " & (wI10012 - wI20015)
                    wUpdate &= ",J0053 =  " & (wI10013 - wJ0013)
                    wUpdate &= ",J0056 =  " & (wI10016 - wI20096)

                    ' This is the J010x counterpart of the block above, pairing wI10061, wI20021,
                    ' wI20063 and wI20066 with J0101, wI20025, wJ0023 and J0106.
                    wUpdate &= ",J0061 =  " & (wI10061 - wI20101)
                    wUpdate &= ",J0062 =  " & (wI20021 - wI20025)
                    wUpdate &= ",J0063 =  " & (wI20063 - wJ0023)
                    wUpdate &= ",J0066 =  " & (wI20066 - wI20106)

                    ' J0072 takes the JISNB J0013+J0014 sum, and J0073 is J0071 minus that sum
                    ' minus J0076. For J0071 = 5000, a lookup of 1200 and J0076 = 300, J0073
                    ' becomes 3500.
                    wUpdate &= ",J0072 =  " & wI20013
                    wUpdate &= ",J0073 =  " & (wI20076 - wI20013 - wI20081)

                    wUpdate &= ",J0082 =  " & (wI20023)
                    wUpdate &= ",J0083 =  " & (wI20082 - wI20023 - wI20086)

                    ' The J009x group is rebuilt from its total J0091: J0092 comes from JISNB
                    ' J0015 and J0093 is the remainder. J0102 and J0103 do the same for J010x with
                    ' JISNB J0025+J0045.
                    wUpdate &= ",J0092 =  " & wI20015
                    wUpdate &= ",J0093 =  " & (wI20091 - wI20015 - wI20096)
                    wUpdate &= ",J0102 =  " & (wI20025)
                    wUpdate &= ",J0103 =  " & (wI20101 - wI20025 - wI20106)

                    '子
                    wUpdate &= ",J0111 =  " & wI20311
                    ' J0111 to J0115 and J0121 to J0125 are copied straight from JISNC2 lookups
                    ' with no arithmetic; their differences against the J019x and J020x groups
                    ' follow at J0151.
                    wUpdate &= ",J0112 =  " & wI20311_2
                    wUpdate &= ",J0113 =  " & wI20312_1
                    wUpdate &= ",J0114 =  " & wI20312_2
                    wUpdate &= ",J0115 =  " & wI20312_3

                    wUpdate &= ",J0121 =  " & wI20322
                    wUpdate &= ",J0122 =  " & wI20024
                    wUpdate &= ",J0123 =  " & wI20323
                    wUpdate &= ",J0124 =  " & wI20324
                    wUpdate &= ",J0125 =  " & wI20325

                    ' Like J0032 and J0042, J0132 and J0142 come from inline JISNC2 lookups, of
                    ' J0012 and J0022.
                    wUpdate &= ",J0132 =  " & Refer2(
                                                     "JISNC2",
                                                     "J0012",
                                                     "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                                      " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                                       " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                                       ""
                                                       )

                    wUpdate &= ",J0142 =  " & Refer2(
                              "JISNC2",
                               "J0022",
                               "NENDO = " & "'" & myReader("tb1_NENDO") & "'" &
                                " And " & "TCD" & " = " & myReader("tb1_TCD") &
                                 " And " & "HCD" & " = " & myReader("tb1_HCD"),
                                 ""
                                                    )

                    ' Each Jx1 to Jx5 position of J0111 to J0115 is paired with the same position
                    ' of the J019x group, using the new J0192 and J0193 rather than the stored
                    ' ones. J0161 to J0165 do the same with J0121 to J0125 against J020x.
                    wUpdate &= ",J0151 =  " & (wI20311 - wI40031)
                    wUpdate &= ",J0152 =  " & (wI20311_2 - wI40033)
                    wUpdate &= ",J0153 =  " & (wI20312_1 - wJ0033)
                    wUpdate &= ",J0154 =  " & (wI20312_2 - wI40034)
                    wUpdate &= ",J0155 =  " & (wI20312_3 - wI40035)

                    wUpdate &= ",J0161 =  " & (wI20322 - wI40041)
                    wUpdate &= ",J0162 =  " & (wI20024 - wI40043)
                    wUpdate &= ",J0163 =  " & (wI20323 - wJ0043)
                    wUpdate &= ",J0164 =  " & (wI20324 - wI40044)
                    wUpdate &= ",J0165 =  " & (wI20325 - wI40045)

                    '被
                    wUpdate &= ",J0172 =  " & wI40013
                    ' J0173 = J0171 minus the new J0172 minus J0174 minus J0175. For example, 1000
                    ' - 400 - 100 - 50 gives 450; the J018x, J019x and J020x groups follow the
                    ' same rule.
                    wUpdate &= ",J0173 =  " & (wI40011 - wI40013 - wI40018 - wI40019)

                    wUpdate &= ",J0182 =  " & wI40023
                    wUpdate &= ",J0183 =  " & (wI40021 - wI40023 - wI40024 - wI40025)

                    wUpdate &= ",J0192 =  " & wI40033
                    wUpdate &= ",J0193 =  " & (wI40031 - wI40033 - wI40034 - wI40035)

                    wUpdate &= ",J0202 =  " & wI40043
                    wUpdate &= ",J0203 =  " & (wI40041 - wI40043 - wI40044 - wI40045)

                    ' The UPDATE addresses the row by the PKSEQ value just read from the reader,
                    ' and the statement ends with a semicolon.
                    wUpdate += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' Runs once per row. This method opens no transaction of its own, so if a
                    ' later row fails, rows already updated are not undone here, and control jumps
                    ' to the Catch.
                    Call _database.ExecuteSql(wUpdate)

                End While
            End If

            ' Reached only when every matching row has been updated, or when none matched.
            swRtn = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception so its type and stack survive.
            Throw New Exception("J05更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure; the Nothing check covers a throw from ExecuteSql2
            ' before the reader was assigned.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return swRtn
    End Function


End Class
