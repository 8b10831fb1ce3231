' Recomputes stored figures for selected JISK042 rows of the current fiscal year and prefecture
' and writes them back in place. JK45更 reads the matching rows through one reader. For each row it
' fetches four values from each of JISY012 and JISY21, keyed by the row's NENDO, TCD and HCD,
' scales the JISY21 values by 1000 and adds them in four groups. One UPDATE per row, keyed by
' PKSEQ, stores the parts, the group sums, an overall total and address text from 保険者マスタ. It
' relies on the class members FiscalYear, PrefectureNumber, InsurerNumber and _database being set
' before it is called.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '2020/01/30
    Public Function JK45更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the query throws
        ' before it is assigned.
        Dim myRdr1 As OdbcDataReader = Nothing
        Dim blnRet As Boolean = False
        ' Every column gets a tb1_ alias, and the loop reads values by those alias names, so
        ' renaming an alias here means changing the matching myRdr1(...) lookups too.
        Dim stSql As String = "select "
        stSql += " tb1.PKSEQ as tb1_PKSEQ"
        stSql += ",tb1.NENDO as tb1_NENDO"
        stSql += ",tb1.TUKI as tb1_TUKI"
        stSql += ",tb1.TCD as tb1_TCD"
        stSql += ",tb1.HCD as tb1_HCD"
        stSql += ",tb1.DIV as tb1_DIV"
        stSql += ",tb1.CHKKEY as tb1_CHKKEY"
        stSql += ",tb1.J0002 as tb1_J0002"
        stSql += ",tb1.J0003 as tb1_J0003"
        stSql += ",tb1.J0004 as tb1_J0004"
        stSql += ",tb1.J0151 as tb1_J0151"
        stSql += ",tb1.J0152 as tb1_J0152"
        stSql += ",tb1.J0153 as tb1_J0153"
        stSql += ",tb1.J0154 as tb1_J0154"
        stSql += ",tb1.J0011 as tb1_J0011"
        stSql += ",tb1.J0012 as tb1_J0012"
        stSql += ",tb1.J0013 as tb1_J0013"
        stSql += ",tb1.J0014 as tb1_J0014"
        stSql += ",tb1.J0021 as tb1_J0021"
        stSql += ",tb1.J0022 as tb1_J0022"
        stSql += ",tb1.J0023 as tb1_J0023"
        stSql += ",tb1.J0024 as tb1_J0024"
        stSql += ",tb1.J0031 as tb1_J0031"
        stSql += ",tb1.J0032 as tb1_J0032"
        stSql += ",tb1.J0033 as tb1_J0033"
        stSql += ",tb1.J0034 as tb1_J0034"
        stSql += ",tb1.J0041 as tb1_J0041"
        stSql += ",tb1.J0042 as tb1_J0042"
        stSql += ",tb1.J0043 as tb1_J0043"
        stSql += ",tb1.J0044 as tb1_J0044"
        stSql += ",tb1.J0051 as tb1_J0051"
        stSql += ",tb1.J0052 as tb1_J0052"
        stSql += ",tb1.J0053 as tb1_J0053"
        stSql += ",tb1.J0054 as tb1_J0054"
        stSql += ",tb1.J0061 as tb1_J0061"
        stSql += ",tb1.J0062 as tb1_J0062"
        stSql += ",tb1.J0063 as tb1_J0063"
        stSql += ",tb1.J0064 as tb1_J0064"
        stSql += ",tb1.J0071 as tb1_J0071"
        stSql += ",tb1.J0072 as tb1_J0072"
        stSql += ",tb1.J0073 as tb1_J0073"
        stSql += ",tb1.J0074 as tb1_J0074"
        stSql += ",tb1.J0081 as tb1_J0081"
        stSql += ",tb1.J0082 as tb1_J0082"
        stSql += ",tb1.J0083 as tb1_J0083"
        stSql += ",tb1.J0084 as tb1_J0084"
        stSql += ",tb1.J0091 as tb1_J0091"
        stSql += ",tb1.J0092 as tb1_J0092"
        stSql += ",tb1.J0093 as tb1_J0093"
        stSql += ",tb1.J0094 as tb1_J0094"
        stSql += ",tb1.J0101 as tb1_J0101"
        stSql += ",tb1.J0102 as tb1_J0102"
        stSql += ",tb1.J0103 as tb1_J0103"
        stSql += ",tb1.J0104 as tb1_J0104"
        stSql += ",tb1.J0111 as tb1_J0111"
        stSql += ",tb1.J0112 as tb1_J0112"
        stSql += ",tb1.J0113 as tb1_J0113"
        stSql += ",tb1.J0114 as tb1_J0114"
        stSql += ",tb1.J0121 as tb1_J0121"
        stSql += ",tb1.J0122 as tb1_J0122"
        stSql += ",tb1.J0123 as tb1_J0123"
        stSql += ",tb1.J0124 as tb1_J0124"
        stSql += ",tb1.J0131 as tb1_J0131"
        stSql += ",tb1.J0132 as tb1_J0132"
        stSql += ",tb1.J0133 as tb1_J0133"
        stSql += ",tb1.J0134 as tb1_J0134"
        stSql += ",tb1.SEL as tb1_SEL"
        stSql += ",tb1.CDATE as tb1_CDATE"

        stSql += " from JISK042 as tb1"


        ' gikbn1 chooses the insurer filter. With 0, only rows whose HCD equals InsurerNumber
        ' match. With 1, every row whose 保険者マスタ entry for the same TCD and HCD has SEL = 1
        ' matches. Any other value satisfies neither branch, so no rows are selected and the
        ' method returns True having changed nothing. In every case HCD must lie between 300 and
        ' 887 inclusive. FiscalYear is quoted as text, while the prefecture and insurer numbers
        ' are inlined as bare numbers.
        stSql += "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) " & " and " & " tb1.HCD between 300 and 887 "
        Try

            ' The reader stays open for the whole loop while each row's UPDATE runs through
            ' _database.ExecuteSql.
            myRdr1 = _database.ExecuteSql2(stSql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If myRdr1.HasRows Then

                Do While (myRdr1.Read())

                    ' TCD and HCD are kept to key the 保険者マスタ lookups for the address columns in
                    ' the UPDATE.
                    Dim tb1_TCD As Decimal = myRdr1("tb1_TCD")
                    Dim tb1_HCD As Decimal = myRdr1("tb1_HCD")

                    ' Null text becomes an empty string so the quote-doubling Replace and the
                    ' quoted literal in the UPDATE always get a value; these four columns are
                    ' otherwise written back unchanged.
                    Dim tb1_J0002 As String = If(IsDBNull(myRdr1("tb1_J0002")), "", myRdr1("tb1_J0002"))
                    Dim tb1_J0003 As String = If(IsDBNull(myRdr1("tb1_J0003")), "", myRdr1("tb1_J0003"))
                    Dim tb1_J0153 As String = If(IsDBNull(myRdr1("tb1_J0153")), "", myRdr1("tb1_J0153"))
                    Dim tb1_J0154 As String = If(IsDBNull(myRdr1("tb1_J0154")), "", myRdr1("tb1_J0154"))

                    ' Each lookup reads one JISY012 column for the same NENDO, TCD and HCD as the
                    ' current row and converts the result to Decimal. Four consecutive columns
                    ' feed each group: J0081-J0084, J0091-J0094, J0121-J0124 and J0141-J0144.
                    Dim tb1_J0081 As Decimal = Refer2("JISY012", "J0081", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0082 As Decimal = Refer2("JISY012", "J0082", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0083 As Decimal = Refer2("JISY012", "J0083", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0084 As Decimal = Refer2("JISY012", "J0084", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")

                    ' JISY21 values are multiplied by 1000 before use. Within a group the source
                    ' columns step by ten per slot (J0051, J0061, J0071), and across groups by one
                    ' (J0051, J0052, J0053, J0054). No JISY21 column feeds the third slot of any
                    ' group.
                    Dim tb1_J0041 As Decimal = Refer2("JISY21", "J0051", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0042 As Decimal = Refer2("JISY21", "J0061", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0044 As Decimal = Refer2("JISY21", "J0071", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000

                    Dim tb1_J0091 As Decimal = Refer2("JISY012", "J0091", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0092 As Decimal = Refer2("JISY012", "J0092", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0093 As Decimal = Refer2("JISY012", "J0093", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0094 As Decimal = Refer2("JISY012", "J0094", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")

                    Dim tb1_J0051 As Decimal = Refer2("JISY21", "J0052", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0052 As Decimal = Refer2("JISY21", "J0062", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0054 As Decimal = Refer2("JISY21", "J0072", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000

                    Dim tb1_J0121 As Decimal = Refer2("JISY012", "J0121", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0122 As Decimal = Refer2("JISY012", "J0122", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0123 As Decimal = Refer2("JISY012", "J0123", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0124 As Decimal = Refer2("JISY012", "J0124", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")

                    Dim tb1_J0101 As Decimal = Refer2("JISY21", "J0053", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0102 As Decimal = Refer2("JISY21", "J0063", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0104 As Decimal = Refer2("JISY21", "J0073", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000

                    Dim tb1_J0141 As Decimal = Refer2("JISY012", "J0141", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0142 As Decimal = Refer2("JISY012", "J0142", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0143 As Decimal = Refer2("JISY012", "J0143", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")
                    Dim tb1_J0144 As Decimal = Refer2("JISY012", "J0144", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "")

                    Dim tb1_J0131 As Decimal = Refer2("JISY21", "J0054", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0132 As Decimal = Refer2("JISY21", "J0064", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000
                    Dim tb1_J0134 As Decimal = Refer2("JISY21", "J0074", "NENDO = " & "'" & myRdr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myRdr1("tb1_TCD") & " And " & "HCD" & " = " & myRdr1("tb1_HCD"), "") * 1000

                    ' First group: each slot adds the JISY012 value to the scaled JISY21 value.
                    ' For example, JISY012.J0081 = 5 and JISY21.J0051 = 2 give tb1_J0041 = 2000
                    ' and calc_J0011 = 2005.
                    Dim calc_J0011 As Decimal = tb1_J0081 + tb1_J0041
                    Dim calc_J0012 As Decimal = tb1_J0082 + tb1_J0042
                    Dim calc_J0014 As Decimal = tb1_J0084 + tb1_J0044
                    ' The third slot has no JISY21 source, so its sum equals the JISY012 value
                    ' alone. The same holds in every group, and 0 is written to that slot's
                    ' scaled-part column (J0043, J0073, J0103 and J0133).
                    Dim tb1_J0043 As Decimal = 0
                    Dim calc_J0013 As Decimal = tb1_J0083 + tb1_J0043

                    ' Second group, built the same way from JISY012 J0091-J0094 and JISY21
                    ' J0052/J0062/J0072.
                    Dim calc_J0021 As Decimal = tb1_J0091 + tb1_J0051
                    Dim calc_J0022 As Decimal = tb1_J0092 + tb1_J0052
                    Dim calc_J0024 As Decimal = tb1_J0094 + tb1_J0054
                    Dim tb1_J0053 As Decimal = 0
                    Dim calc_J0023 As Decimal = tb1_J0093 + tb1_J0053

                    ' Third group, from JISY012 J0121-J0124 and JISY21 J0053/J0063/J0073.
                    Dim calc_J0031 As Decimal = tb1_J0121 + tb1_J0101
                    Dim calc_J0032 As Decimal = tb1_J0122 + tb1_J0102
                    Dim calc_J0034 As Decimal = tb1_J0124 + tb1_J0104
                    Dim tb1_J0103 As Decimal = 0
                    Dim calc_J0033 As Decimal = tb1_J0123 + tb1_J0103

                    ' Fourth group, from JISY012 J0141-J0144 and JISY21 J0054/J0064/J0074.
                    Dim calc_J0041 As Decimal = tb1_J0141 + tb1_J0131
                    Dim calc_J0042 As Decimal = tb1_J0142 + tb1_J0132
                    Dim calc_J0044 As Decimal = tb1_J0144 + tb1_J0134
                    Dim tb1_J0133 As Decimal = 0
                    Dim calc_J0043 As Decimal = tb1_J0143 + tb1_J0133

                    ' The UPDATE lays out each group as three blocks of four columns: its sums,
                    ' then the JISY012 parts, then the scaled JISY21 parts. The first group goes
                    ' to J0021-J0044, the second to J0051-J0074, the third to J0081-J0104 and the
                    ' fourth to J0111-J0134. Numbers are inlined by string conversion rather than
                    ' passed as parameters.
                    Dim sSql As String = "UPDATE JISK042 SET "
                    ' Address text comes from 保険者マスタ ADD1 and ADD2 for the row's TCD and HCD. Each
                    ' single quote is doubled so the text stays inside the SQL string literal.
                    sSql += " J0151 = " & " '" & Replace(Refer("保険者マスタ", "ADD1", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD, ""), "'", "''") & "'"
                    sSql += ",J0152 = " & " '" & Replace(Refer("保険者マスタ", "ADD2", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD, ""), "'", "''") & "'"
                    sSql += ",J0002 = " & " '" & Replace(tb1_J0002, "'", "''") & "'"
                    sSql += ",J0003 = " & " '" & Replace(tb1_J0003, "'", "''") & "'"
                    sSql += ",J0153 = " & " '" & Replace(tb1_J0153, "'", "''") & "'"
                    sSql += ",J0154 = " & " '" & Replace(tb1_J0154, "'", "''") & "'"
                    ' In VB, + binds tighter than &, so the three sums are added before being
                    ' appended. The total covers the first, fourth and third groups only; the
                    ' second group's sums (J0051-J0054) are not part of J0011-J0014. For example,
                    ' first-slot sums of 2005, 10 and 30 give J0011 = 2045.
                    sSql += ",J0011 =  " & calc_J0011 + calc_J0041 + calc_J0031
                    sSql += ",J0012 =  " & calc_J0012 + calc_J0042 + calc_J0032
                    sSql += ",J0013 =  " & calc_J0013 + calc_J0043 + calc_J0033
                    sSql += ",J0014 =  " & calc_J0014 + calc_J0044 + calc_J0034
                    ' The first group's sums are stored a second time here, so J0021-J0024 always
                    ' equal their part of the total above.
                    sSql += ",J0021 =  " & calc_J0011
                    sSql += ",J0022 =  " & calc_J0012
                    sSql += ",J0023 =  " & calc_J0013
                    sSql += ",J0024 =  " & calc_J0014
                    sSql += ",J0031 =  " & tb1_J0081
                    sSql += ",J0032 =  " & tb1_J0082
                    sSql += ",J0033 =  " & tb1_J0083
                    sSql += ",J0034 =  " & tb1_J0084
                    sSql += ",J0041 =  " & tb1_J0041
                    sSql += ",J0042 =  " & tb1_J0042
                    sSql += ",J0043 =  " & tb1_J0043
                    sSql += ",J0044 =  " & tb1_J0044
                    sSql += ",J0051 =  " & calc_J0021
                    sSql += ",J0052 =  " & calc_J0022
                    sSql += ",J0053 =  " & calc_J0023
                    sSql += ",J0054 =  " & calc_J0024
                    sSql += ",J0061 =  " & tb1_J0091
                    sSql += ",J0062 =  " & tb1_J0092
                    sSql += ",J0063 =  " & tb1_J0093
                    sSql += ",J0064 =  " & tb1_J0094
                    sSql += ",J0071 =  " & tb1_J0051
                    sSql += ",J0072 =  " & tb1_J0052
                    sSql += ",J0073 =  " & tb1_J0053
                    sSql += ",J0074 =  " & tb1_J0054
                    sSql += ",J0081 =  " & calc_J0031
                    sSql += ",J0082 =  " & calc_J0032
                    sSql += ",J0083 =  " & calc_J0033
                    sSql += ",J0084 =  " & calc_J0034
                    sSql += ",J0091 =  " & tb1_J0121
                    sSql += ",J0092 =  " & tb1_J0122
                    sSql += ",J0093 =  " & tb1_J0123
                    sSql += ",J0094 =  " & tb1_J0124
                    sSql += ",J0101 =  " & tb1_J0101
                    sSql += ",J0102 =  " & tb1_J0102
                    sSql += ",J0103 =  " & tb1_J0103
                    sSql += ",J0104 =  " & tb1_J0104
                    sSql += ",J0111 =  " & calc_J0041
                    sSql += ",J0112 =  " & calc_J0042
                    sSql += ",J0113 =  " & calc_J0043
                    sSql += ",J0114 =  " & calc_J0044
                    sSql += ",J0121 =  " & tb1_J0141
                    sSql += ",J0122 =  " & tb1_J0142
                    sSql += ",J0123 =  " & tb1_J0143
                    sSql += ",J0124 =  " & tb1_J0144
                    sSql += ",J0131 =  " & tb1_J0131
                    sSql += ",J0132 =  " & tb1_J0132
                    sSql += ",J0133 =  " & tb1_J0133
                    sSql += ",J0134 =  " & tb1_J0134

                    ' The UPDATE targets the row by the PKSEQ value taken from the reader's
                    ' current record.
                    sSql += " where PKSEQ = " & myRdr1("tb1_PKSEQ") & ";"



                    ' Each row's UPDATE runs immediately, before the next row is read. A failure
                    ' here leaves the loop through the Catch block, so later rows are not
                    ' processed.
                    _database.ExecuteSql(sSql)


                Loop


            End If

            ' blnRet is only ever set to True, so a normal return is always True; failures reach
            ' the caller as exceptions instead.
            blnRet = True

            Return blnRet
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("JK45更 " & ex.Message, ex)
        Finally

            ' Runs on both success and failure, releasing the reader returned by ExecuteSql2.
            If myRdr1 IsNot Nothing Then myRdr1.Dispose()

        End Try
    End Function


End Class
