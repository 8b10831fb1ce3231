' Recalculates the derived figures of each JISY0812 row for one fiscal year and prefecture and
' writes them back into that same row. The single method selects the rows, fetches matching
' amounts from JISY08F222 and JISY08F22F and a rate from 基礎率 through Refer2, combines them with
' the row's own input columns, and issues one UPDATE per row keyed by PKSEQ. It depends on
' FiscalYear, PrefectureNumber and InsurerNumber already being set on the instance, and on
' _database for running SQL and _common for rounding. Rows are handled one at a time: all lookups
' and arithmetic for a row finish before its UPDATE text is built and run.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 picks the set of insurers: 0 processes only the row whose HCD equals InsurerNumber,
    ''' and 1 processes every insurer that 保険者マスタ flags with SEL = 1. Any other value matches no
    ''' rows, so nothing is updated and the method still returns True. Callers get either True or an
    ''' exception, because every failure is rethrown from the Catch below.
    ''' </summary>
    Public Function J07021更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it even when ExecuteSql2
        ' itself throws and the variable is still Nothing.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' Nothing for a Boolean is False. That value is never returned, because the method either
        ' reaches the assignment to True or throws.
        J07021更 = Nothing
        Dim strSQL As String
        ' PKSEQ is selected because the UPDATE at the end of the loop targets the row by it. Each
        ' column gets a tb1_ alias, and every dr(...) read below uses those aliases, so renaming
        ' an alias here needs the matching read changed too.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' J0001 is read back only as a column name in the UPDATE. Its stored value is replaced by
        ' the rate chosen for the row.
        strSQL += ",tb1.J0001 as tb1_J0001"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0012 as tb1_J0012"
        strSQL += ",tb1.J0013 as tb1_J0013"
        strSQL += ",tb1.J0015 as tb1_J0015"
        strSQL += ",tb1.J0016 as tb1_J0016"
        strSQL += ",tb1.J0017 as tb1_J0017"
        strSQL += ",tb1.J0018 as tb1_J0018"
        strSQL += ",tb1.J0019 as tb1_J0019"
        strSQL += ",tb1.J0021 as tb1_J0021"
        strSQL += ",tb1.J0022 as tb1_J0022"
        strSQL += ",tb1.J0023 as tb1_J0023"
        strSQL += ",tb1.J0025 as tb1_J0025"
        strSQL += ",tb1.J0026 as tb1_J0026"
        strSQL += ",tb1.J0027 as tb1_J0027"
        strSQL += ",tb1.J0028 as tb1_J0028"
        strSQL += ",tb1.J0029 as tb1_J0029"
        strSQL += ",tb1.J0031 as tb1_J0031"
        strSQL += ",tb1.J0032 as tb1_J0032"
        strSQL += ",tb1.J0033 as tb1_J0033"
        strSQL += ",tb1.J0035 as tb1_J0035"
        strSQL += ",tb1.J0036 as tb1_J0036"
        strSQL += ",tb1.J0037 as tb1_J0037"
        strSQL += ",tb1.J0038 as tb1_J0038"
        strSQL += ",tb1.J0039 as tb1_J0039"
        strSQL += ",tb1.J0041 as tb1_J0041"
        strSQL += ",tb1.J0042 as tb1_J0042"
        strSQL += ",tb1.J0043 as tb1_J0043"
        strSQL += ",tb1.J0045 as tb1_J0045"
        strSQL += ",tb1.J0046 as tb1_J0046"
        strSQL += ",tb1.J0047 as tb1_J0047"
        strSQL += ",tb1.J0048 as tb1_J0048"
        strSQL += ",tb1.J0049 as tb1_J0049"
        strSQL += ",tb1.J0051 as tb1_J0051"
        strSQL += ",tb1.J0052 as tb1_J0052"
        strSQL += ",tb1.J0053 as tb1_J0053"
        strSQL += ",tb1.J0055 as tb1_J0055"
        strSQL += ",tb1.J0056 as tb1_J0056"
        strSQL += ",tb1.J0057 as tb1_J0057"
        strSQL += ",tb1.J0058 as tb1_J0058"
        strSQL += ",tb1.J0059 as tb1_J0059"
        strSQL += ",tb1.J0061 as tb1_J0061"
        strSQL += ",tb1.J0062 as tb1_J0062"
        strSQL += ",tb1.J0063 as tb1_J0063"
        strSQL += ",tb1.J0071 as tb1_J0071"
        strSQL += ",tb1.J0072 as tb1_J0072"
        strSQL += ",tb1.J0073 as tb1_J0073"
        strSQL += ",tb1.J0075 as tb1_J0075"
        strSQL += ",tb1.J0076 as tb1_J0076"
        strSQL += ",tb1.J0078 as tb1_J0078"
        strSQL += ",tb1.J0079 as tb1_J0079"
        strSQL += ",tb1.J0081 as tb1_J0081"
        strSQL += ",tb1.J0082 as tb1_J0082"
        strSQL += ",tb1.J0083 as tb1_J0083"
        strSQL += ",tb1.J0085 as tb1_J0085"
        strSQL += ",tb1.J0086 as tb1_J0086"
        strSQL += ",tb1.J0088 as tb1_J0088"
        strSQL += ",tb1.J0089 as tb1_J0089"
        strSQL += ",tb1.J0091 as tb1_J0091"
        strSQL += ",tb1.J0092 as tb1_J0092"
        strSQL += ",tb1.J0093 as tb1_J0093"
        strSQL += ",tb1.J0095 as tb1_J0095"
        strSQL += ",tb1.J0096 as tb1_J0096"
        strSQL += ",tb1.J0098 as tb1_J0098"
        strSQL += ",tb1.J0099 as tb1_J0099"
        strSQL += ",tb1.J0101 as tb1_J0101"
        strSQL += ",tb1.J0102 as tb1_J0102"
        strSQL += ",tb1.J0103 as tb1_J0103"
        strSQL += ",tb1.J0105 as tb1_J0105"
        strSQL += ",tb1.J0106 as tb1_J0106"
        strSQL += ",tb1.J0108 as tb1_J0108"
        strSQL += ",tb1.J0109 as tb1_J0109"
        strSQL += ",tb1.J0111 as tb1_J0111"
        strSQL += ",tb1.J0112 as tb1_J0112"
        strSQL += ",tb1.J0113 as tb1_J0113"
        strSQL += ",tb1.J0115 as tb1_J0115"
        strSQL += ",tb1.J0116 as tb1_J0116"
        strSQL += ",tb1.J0118 as tb1_J0118"
        strSQL += ",tb1.J0119 as tb1_J0119"
        strSQL += ",tb1.J0121 as tb1_J0121"
        strSQL += ",tb1.J0122 as tb1_J0122"
        strSQL += ",tb1.J0123 as tb1_J0123"
        strSQL += ",tb1.J0131 as tb1_J0131"
        strSQL += ",tb1.J0132 as tb1_J0132"
        strSQL += ",tb1.J0133 as tb1_J0133"
        strSQL += ",tb1.J0135 as tb1_J0135"
        strSQL += ",tb1.J0136 as tb1_J0136"
        strSQL += ",tb1.J0137 as tb1_J0137"
        strSQL += ",tb1.J0138 as tb1_J0138"
        strSQL += ",tb1.J0139 as tb1_J0139"
        strSQL += ",tb1.J0141 as tb1_J0141"
        strSQL += ",tb1.J0142 as tb1_J0142"
        strSQL += ",tb1.J0143 as tb1_J0143"
        strSQL += ",tb1.J0145 as tb1_J0145"
        strSQL += ",tb1.J0146 as tb1_J0146"
        strSQL += ",tb1.J0147 as tb1_J0147"
        strSQL += ",tb1.J0148 as tb1_J0148"
        strSQL += ",tb1.J0149 as tb1_J0149"
        strSQL += ",tb1.J0151 as tb1_J0151"
        strSQL += ",tb1.J0152 as tb1_J0152"
        strSQL += ",tb1.J0161 as tb1_J0161"
        strSQL += ",tb1.J0162 as tb1_J0162"
        strSQL += ",tb1.J0163 as tb1_J0163"
        strSQL += ",tb1.J0165 as tb1_J0165"
        strSQL += ",tb1.J0166 as tb1_J0166"
        strSQL += ",tb1.J0167 as tb1_J0167"
        strSQL += ",tb1.J0168 as tb1_J0168"
        strSQL += ",tb1.J0169 as tb1_J0169"
        strSQL += ",tb1.J0171 as tb1_J0171"
        strSQL += ",tb1.J0172 as tb1_J0172"
        strSQL += ",tb1.J0173 as tb1_J0173"
        strSQL += ",tb1.J0175 as tb1_J0175"
        strSQL += ",tb1.J0176 as tb1_J0176"
        strSQL += ",tb1.J0177 as tb1_J0177"
        strSQL += ",tb1.J0178 as tb1_J0178"
        strSQL += ",tb1.J0179 as tb1_J0179"
        strSQL += ",tb1.J0181 as tb1_J0181"
        strSQL += ",tb1.J0182 as tb1_J0182"
        strSQL += ",tb1.J0191 as tb1_J0191"
        strSQL += ",tb1.J0192 as tb1_J0192"
        strSQL += ",tb1.J0193 as tb1_J0193"
        ' The same JISY0812 rows that are selected here are the ones updated below, so the loop
        ' reads and writes one table.
        strSQL += " from JISY0812 as tb1"

        ' NENDO is compared as quoted text, while TCD and the insurer numbers on the next lines
        ' are inserted as bare numbers.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " '年度
        strSQL += " " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " '都道府県
        ' Worked case: with gikbn1 = 0 and InsurerNumber = 12 the left branch keeps only HCD 12
        ' and the right branch is false. With gikbn1 = 1 the left branch is false and each row is
        ' kept when its 保険者マスタ entry for the same TCD and HCD has SEL = 1. A row with no master
        ' entry gives a NULL subquery result, which never equals 1 under SQL rules, so that row is
        ' left out. The subquery must yield at most one row per TCD and HCD pair, or the database
        ' reports an error that reaches the Catch.
        strSQL += " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Limits HCD to 1 through 887. The 基準 choice below splits that range at 299/300, so every
        ' whole-number HCD kept here falls into one of the two rate branches.
        strSQL += " " & " and  tb1.HCD between 001 and 887 " '保険者番号

        Try
            ' ExecuteSql2 hands back an open reader. The UPDATEs inside the loop run through
            ' _database.ExecuteSql while this reader is still being read.
            dr = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still returns True.
            If dr.HasRows Then
                While (dr.Read())
                    ' NENDO must convert with CDate, and HCD must convert to a number. HCD chooses
                    ' the rate branch and whether J0063 and J0123 are filled.
                    Dim Nendo As Date = CDate(dr("tb1_NENDO"))
                    Dim HCD As Decimal = CType(dr("tb1_HCD"), Decimal)

                    ' Each input column is cast straight to Decimal. A NULL in any of them makes
                    ' the cast throw, which ends the whole run through the Catch.
                    Dim inJ0011 As Decimal = CType(dr("tb1_J0011"), Decimal)
                    Dim inJ0012 As Decimal = CType(dr("tb1_J0012"), Decimal)
                    Dim inJ0015 As Decimal = CType(dr("tb1_J0015"), Decimal)
                    Dim inJ0016 As Decimal = CType(dr("tb1_J0016"), Decimal)
                    Dim inJ0017 As Decimal = CType(dr("tb1_J0017"), Decimal)
                    ' Each ref value adds the same column from JISY08F222 and JISY08F22F, both
                    ' filtered on this row's NENDO, TCD and HCD. For example, 120 in one table and
                    ' 30 in the other gives 150. The filter text embeds the raw column values,
                    ' with NENDO quoted and TCD and HCD left bare. The J1502 to J1509 sums are
                    ' kept in variables because some feed totals or J0063 as well as their own
                    ' output column.
                    Dim refJ1502 As Decimal = Refer2("JISY08F222", "J1502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J1502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ1506 As Decimal = Refer2("JISY08F222", "J1506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J1506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ1508 As Decimal = Refer2("JISY08F222", "J1508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J1508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ1509 As Decimal = Refer2("JISY08F222", "J1509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J1509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim inJ0031 As Decimal = CType(dr("tb1_J0031"), Decimal)
                    Dim inJ0032 As Decimal = CType(dr("tb1_J0032"), Decimal)
                    Dim inJ0035 As Decimal = CType(dr("tb1_J0035"), Decimal)
                    Dim inJ0036 As Decimal = CType(dr("tb1_J0036"), Decimal)
                    Dim inJ0037 As Decimal = CType(dr("tb1_J0037"), Decimal)

                    ' Same pair-summing lookup for the J25xx columns, which back J0042, J0047,
                    ' J0048 and J0049 and the J0062 and J0063 figures.
                    Dim refJ2502 As Decimal = Refer2("JISY08F222", "J2502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J2502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ2506 As Decimal = Refer2("JISY08F222", "J2506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J2506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ2508 As Decimal = Refer2("JISY08F222", "J2508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J2508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ2509 As Decimal = Refer2("JISY08F222", "J2509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J2509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim inJ0051 As Decimal = CType(dr("tb1_J0051"), Decimal)
                    Dim inJ0052 As Decimal = CType(dr("tb1_J0052"), Decimal)
                    Dim inJ0055 As Decimal = CType(dr("tb1_J0055"), Decimal)
                    Dim inJ0056 As Decimal = CType(dr("tb1_J0056"), Decimal)
                    Dim inJ0057 As Decimal = CType(dr("tb1_J0057"), Decimal)

                    ' The 07, 09 and 11 blocks read no J0xx7 column, because their J0xx9 result is
                    ' J0xx2 alone with no 80% share.
                    Dim inJ0071 As Decimal = CType(dr("tb1_J0071"), Decimal)
                    Dim inJ0072 As Decimal = CType(dr("tb1_J0072"), Decimal)
                    Dim inJ0075 As Decimal = CType(dr("tb1_J0075"), Decimal)
                    Dim inJ0076 As Decimal = CType(dr("tb1_J0076"), Decimal)

                    ' For the J35xx and J45xx columns no xx06 value is fetched into a variable.
                    ' J0123 therefore combines only the 02 and 09 sums.
                    Dim refJ3502 As Decimal = Refer2("JISY08F222", "J3502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J3502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ3508 As Decimal = Refer2("JISY08F222", "J3508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J3508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ3509 As Decimal = Refer2("JISY08F222", "J3509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J3509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim inJ0091 As Decimal = CType(dr("tb1_J0091"), Decimal)
                    Dim inJ0092 As Decimal = CType(dr("tb1_J0092"), Decimal)
                    Dim inJ0095 As Decimal = CType(dr("tb1_J0095"), Decimal)
                    Dim inJ0096 As Decimal = CType(dr("tb1_J0096"), Decimal)
                    Dim refJ4502 As Decimal = Refer2("JISY08F222", "J4502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J4502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ4508 As Decimal = Refer2("JISY08F222", "J4508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J4508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim refJ4509 As Decimal = Refer2("JISY08F222", "J4509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISY08F22F", "J4509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim inJ0111 As Decimal = CType(dr("tb1_J0111"), Decimal)
                    Dim inJ0112 As Decimal = CType(dr("tb1_J0112"), Decimal)
                    Dim inJ0115 As Decimal = CType(dr("tb1_J0115"), Decimal)
                    Dim inJ0116 As Decimal = CType(dr("tb1_J0116"), Decimal)

                    ' Inputs for the 13, 14, 16 and 17 blocks, whose results form the J0151 and
                    ' J0181 subtotals below.
                    Dim inJ0131 As Decimal = CType(dr("tb1_J0131"), Decimal)
                    Dim inJ0132 As Decimal = CType(dr("tb1_J0132"), Decimal)
                    Dim inJ0135 As Decimal = CType(dr("tb1_J0135"), Decimal)
                    Dim inJ0136 As Decimal = CType(dr("tb1_J0136"), Decimal)
                    Dim inJ0141 As Decimal = CType(dr("tb1_J0141"), Decimal)
                    Dim inJ0142 As Decimal = CType(dr("tb1_J0142"), Decimal)
                    Dim inJ0145 As Decimal = CType(dr("tb1_J0145"), Decimal)
                    Dim inJ0146 As Decimal = CType(dr("tb1_J0146"), Decimal)
                    Dim inJ0147 As Decimal = CType(dr("tb1_J0147"), Decimal)
                    Dim inJ0161 As Decimal = CType(dr("tb1_J0161"), Decimal)
                    Dim inJ0162 As Decimal = CType(dr("tb1_J0162"), Decimal)
                    Dim inJ0165 As Decimal = CType(dr("tb1_J0165"), Decimal)
                    Dim inJ0166 As Decimal = CType(dr("tb1_J0166"), Decimal)
                    Dim inJ0171 As Decimal = CType(dr("tb1_J0171"), Decimal)
                    Dim inJ0172 As Decimal = CType(dr("tb1_J0172"), Decimal)
                    Dim inJ0175 As Decimal = CType(dr("tb1_J0175"), Decimal)
                    Dim inJ0176 As Decimal = CType(dr("tb1_J0176"), Decimal)
                    Dim inJ0177 As Decimal = CType(dr("tb1_J0177"), Decimal)

                    ' The rate depends on the insurer number: HCD 1–299 reads 基礎率.率 with 区分コード 09
                    ' for the year, 300–887 reads it with 区分コード 13, and anything else gets 0. The
                    ' year is inserted as the text form of the converted Date Nendo. The other
                    ' lookups insert the raw NENDO value instead.
                    Dim 基準 As Decimal = If(1 <= HCD And HCD <= 299, Refer2("基礎率", "率", "年度 = " & "'" & Nendo & "'" & " And " & "区分コード = 09", ""), If(300 <= HCD And HCD <= 887, Refer2("基礎率", "率", "年度 = " & "'" & Nendo & "'" & " And " & "区分コード = 13", ""), 0))

                    ' Each block follows one pattern: J0xx8 is input 1 minus input 5, and J0xx9 is
                    ' built from input 2. For example, J0011 = 1000 and J0015 = 150 give J0018 =
                    ' 850.
                    Dim outJ0018 As Decimal = inJ0011 - inJ0015
                    Dim outJ0019 As Decimal = inJ0012 + inJ0017
                    Dim outJ0038 As Decimal = inJ0031 - inJ0035
                    ' Takes 80% of J0038 as a whole number with ROUND_DOWN, then adds J0037.
                    ' Worked case: J0031 = 1500 and J0035 = 250 give J0038 = 1250, and 1250 × 8 /
                    ' 10 = 1000. With J0037 = 40 the result is 1040. The rounded value passes
                    ' through a grouped text form such as 1,000 before it is converted back to a
                    ' number.
                    Dim outJ0039 As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(outJ0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(inJ0037))
                    Dim outJ0058 As Decimal = inJ0051 - inJ0055
                    ' The 05 block uses the same 80%-plus-J0057 rule as the 03 block above.
                    Dim outJ0059 As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(outJ0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(inJ0057))
                    ' The subtotal mixes the row's own 01, 03 and 05 results with the looked-up
                    ' J1508 and J2508 sums. J0062 on the next line does the same with the 9
                    ' columns.
                    Dim outJ0061 As Decimal = outJ0018 + refJ1508 + outJ0038 + refJ2508 + outJ0058
                    Dim outJ0062 As Decimal = outJ0019 + refJ1509 + outJ0039 + refJ2509 + outJ0059
                    Dim outJ0078 As Decimal = inJ0071 - inJ0075
                    ' Blocks 07, 09 and 11 carry J0xx2 straight into J0xx9 with no share factor.
                    Dim outJ0079 As Decimal = inJ0072
                    Dim outJ0098 As Decimal = inJ0091 - inJ0095
                    Dim outJ0099 As Decimal = inJ0092
                    Dim outJ0118 As Decimal = inJ0111 - inJ0115
                    Dim outJ0119 As Decimal = inJ0112
                    ' The 07, 09 and 11 results plus the J3508 and J4508 sums form J0121. J0122 on
                    ' the next line does the same with the 9 columns.
                    Dim outJ0121 As Decimal = outJ0078 + refJ3508 + outJ0098 + refJ4508 + outJ0118
                    Dim outJ0122 As Decimal = outJ0079 + refJ3509 + outJ0099 + refJ4509 + outJ0119
                    Dim outJ0138 As Decimal = inJ0131 - inJ0135
                    ' J0139 rounds its 80% part and its rate part separately before adding them.
                    ' Worked case: J0138 = 2000 and 基準 = 0.05 give 1600 + 100 = 1700. Rounding
                    ' twice means this total need not match rounding 2000 × 0.85 once.
                    Dim baseJ0139 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(outJ0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    Dim rateJ0139 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(outJ0138 * 基準, 0, enmRoundType.ROUND_DOWN)))
                    Dim outJ0139 As Decimal = baseJ0139 + rateJ0139
                    Dim outJ0148 As Decimal = inJ0141 - inJ0145
                    ' The 14 and 17 blocks add J0xx7 to J0xx2 without any share, just like the 01
                    ' block.
                    Dim outJ0149 As Decimal = inJ0142 + inJ0147
                    ' J0151 and J0152 combine the 13 and 14 blocks. They feed the grand totals
                    ' only through these variables.
                    Dim outJ0151 As Decimal = outJ0138 + outJ0148
                    Dim outJ0152 As Decimal = outJ0139 + outJ0149
                    Dim outJ0168 As Decimal = inJ0161 - inJ0165
                    ' Unlike J0139, the 80% and the rate are added first and the product is
                    ' rounded once. Because 0.8 is a Double literal, this product is worked out as
                    ' a Double before CDec turns it back into a Decimal.
                    Dim outJ0169 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(outJ0168 * (0.8 + 基準)), 0, enmRoundType.ROUND_DOWN)))
                    Dim outJ0178 As Decimal = inJ0171 - inJ0175
                    Dim outJ0179 As Decimal = inJ0172 + inJ0177
                    ' J0181 and J0182 combine the 16 and 17 blocks in the same way as J0151 and
                    ' J0152.
                    Dim outJ0181 As Decimal = outJ0168 + outJ0178
                    Dim outJ0182 As Decimal = outJ0169 + outJ0179
                    ' The grand totals add the four subtotals. For example, 1000 + 500 + 300 + 200
                    ' gives J0191 = 1800. J0193 below is worked out from these two variables.
                    Dim outJ0191 As Decimal = outJ0061 + outJ0121 + outJ0151 + outJ0181
                    Dim outJ0192 As Decimal = outJ0062 + outJ0122 + outJ0152 + outJ0182

                    ' One UPDATE is built and run for each row read, so each row's figures are
                    ' stored before the next row is read.
                    strSQL = "UPDATE JISY0812 SET "
                    ' Stores the rate that was applied, which is 0 when HCD is in neither range,
                    ' so the row records which 基礎率 value its J0139 and J0169 used.
                    strSQL += " J0001 =  " & 基準.ToString
                    ' Each J0xx3 is input 1 minus inputs 2, 5 and 6. For example, 1000 − 600 − 100
                    ' − 50 = 250.
                    strSQL += ",J0013 =  " & (inJ0011 - inJ0012 - inJ0015 - inJ0016).ToString
                    ' Rewritten inline with the same formula as outJ0018. The stored column and
                    ' the total that feeds J0061 come from matching expressions and must stay in
                    ' step.
                    strSQL += ",J0018 =  " & (inJ0011 - inJ0015).ToString
                    strSQL += ",J0019 =  " & (inJ0012 + inJ0017).ToString
                    ' J0021 and its neighbours J0023, J0025 and J0026 are looked up inline,
                    ' because each sum is used only for its own column. Each is again the
                    ' JISY08F222 value plus the JISY08F22F value for the same NENDO, TCD and HCD.
                    strSQL += ",J0021 =  " & (Refer2("JISY08F222", "J1501",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J1501",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0022 =  " & refJ1502.ToString
                    strSQL += ",J0023 =  " & (Refer2("JISY08F222", "J1503",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J1503",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0025 =  " & (Refer2("JISY08F222", "J1504",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J1504",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0026 =  " & (Refer2("JISY08F222", "J1505",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J1505",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0027 =  " & refJ1506.ToString
                    ' J0028 and J0029 store the same sums that were added into J0061 and J0062, so
                    ' the stored parts add up to the stored subtotal.
                    strSQL += ",J0028 =  " & refJ1508.ToString
                    strSQL += ",J0029 =  " & refJ1509.ToString
                    strSQL += ",J0033 =  " & (inJ0031 - inJ0032 - inJ0035 - inJ0036).ToString
                    strSQL += ",J0038 =  " & (inJ0031 - inJ0035).ToString
                    ' J0039 uses the rounded 80% value computed earlier, not a fresh inline
                    ' formula.
                    strSQL += ",J0039 =  " & outJ0039.ToString
                    strSQL += ",J0041 =  " & (Refer2("JISY08F222", "J2501",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J2501",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0042 =  " & refJ2502.ToString
                    strSQL += ",J0043 =  " & (Refer2("JISY08F222", "J2503",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J2503",
                                                                 "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                 "")).ToString
                    strSQL += ",J0045 =  " & (Refer2("JISY08F222", "J2504",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J2504",
                                                                 "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                 "")).ToString
                    strSQL += ",J0046 =  " & (Refer2("JISY08F222", "J2505",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J2505",
                                                                 "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                 "")).ToString
                    strSQL += ",J0047 =  " & refJ2506.ToString
                    strSQL += ",J0048 =  " & refJ2508.ToString
                    strSQL += ",J0049 =  " & refJ2509.ToString
                    strSQL += ",J0053 =  " & (inJ0051 - inJ0052 - inJ0055 - inJ0056).ToString
                    strSQL += ",J0058 =  " & (inJ0051 - inJ0055).ToString
                    strSQL += ",J0059 =  " & outJ0059.ToString
                    ' J0061 and J0062 are recomputed inline, while J0191 and J0192 use outJ0061
                    ' and outJ0062. A formula change has to be made in both places, or the grand
                    ' totals will disagree with the stored subtotals.
                    strSQL += ",J0061 =  " & (outJ0018 + refJ1508 + outJ0038 + refJ2508 + outJ0058).ToString
                    strSQL += ",J0062 =  " & (outJ0019 + refJ1509 + outJ0039 + refJ2509 + outJ0059).ToString
                    ' Filled only for HCD 1–299, otherwise 0. Worked case for HCD 150: J1502 =
                    ' 500, J1506 = 100, J1509 = 200 give 400, and J2502 = 300, J2506 = 0, J2509 =
                    ' 50 give 250, so J0063 = 650.
                    strSQL += ",J0063 =  " & If(1 <= HCD And HCD <= 299, refJ1502 + refJ1506 - refJ1509 + (refJ2502 + refJ2506 - refJ2509), 0).ToString
                    strSQL += ",J0073 =  " & (inJ0071 - inJ0072 - inJ0075 - inJ0076).ToString
                    strSQL += ",J0078 =  " & (inJ0071 - inJ0075).ToString
                    ' J0079, J0099 and J0119 store input 2 unchanged, matching outJ0079, outJ0099
                    ' and outJ0119.
                    strSQL += ",J0079 =  " & inJ0072.ToString
                    strSQL += ",J0081 =  " & (Refer2("JISY08F222", "J3501",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J3501",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0082 =  " & refJ3502.ToString
                    strSQL += ",J0083 =  " & (Refer2("JISY08F222", "J3503",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J3503",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0085 =  " & (Refer2("JISY08F222", "J3504",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J3504",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0086 =  " & (Refer2("JISY08F222", "J3505",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J3505",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    ' The J3508 and J3509 sums are also inside J0121 and J0122, the same way J1508
                    ' and J1509 are inside J0061 and J0062.
                    strSQL += ",J0088 =  " & refJ3508.ToString
                    strSQL += ",J0089 =  " & refJ3509.ToString
                    strSQL += ",J0093 =  " & (inJ0091 - inJ0092 - inJ0095 - inJ0096).ToString
                    strSQL += ",J0098 =  " & (inJ0091 - inJ0095).ToString
                    strSQL += ",J0099 =  " & inJ0092.ToString
                    strSQL += ",J0101 =  " & (Refer2("JISY08F222", "J4501",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J4501",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0102 =  " & refJ4502.ToString
                    strSQL += ",J0103 =  " & (Refer2("JISY08F222", "J4503",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J4503",
                                                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                "")).ToString
                    strSQL += ",J0105 =  " & (Refer2("JISY08F222", "J4504",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J4504",
                                                                 "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                 "")).ToString
                    strSQL += ",J0106 =  " & (Refer2("JISY08F222", "J4505",
                                                  "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                  "") + Refer2("JISY08F22F", "J4505",
                                                                 "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                                 "")).ToString
                    strSQL += ",J0108 =  " & refJ4508.ToString
                    strSQL += ",J0109 =  " & refJ4509.ToString
                    strSQL += ",J0113 =  " & (inJ0111 - inJ0112 - inJ0115 - inJ0116).ToString
                    strSQL += ",J0118 =  " & (inJ0111 - inJ0115).ToString
                    strSQL += ",J0119 =  " & inJ0112.ToString
                    ' Recomputed inline in the same way as J0061, so it must stay identical to
                    ' outJ0121, which feeds J0191.
                    strSQL += ",J0121 =  " & (outJ0078 + refJ3508 + outJ0098 + refJ4508 + outJ0118).ToString
                    strSQL += ",J0122 =  " & (outJ0079 + refJ3509 + outJ0099 + refJ4509 + outJ0119).ToString
                    ' Filled only for HCD 1–299, otherwise 0. For example, J3502 = 400, J3509 =
                    ' 100, J4502 = 200 and J4509 = 50 give 300 + 150 = 450. No xx06 value is added
                    ' here, unlike J0063.
                    strSQL += ",J0123 =  " & If(1 <= HCD And HCD <= 299, refJ3502 - refJ3509 + (refJ4502 - refJ4509), 0).ToString
                    strSQL += ",J0133 =  " & (inJ0131 - inJ0132 - inJ0135 - inJ0136).ToString
                    strSQL += ",J0138 =  " & (inJ0131 - inJ0135).ToString
                    ' J0139 is the sum of the separately rounded parts computed earlier.
                    strSQL += ",J0139 =  " & outJ0139.ToString
                    strSQL += ",J0143 =  " & (inJ0141 - inJ0142 - inJ0145 - inJ0146).ToString
                    strSQL += ",J0148 =  " & (inJ0141 - inJ0145).ToString
                    strSQL += ",J0149 =  " & (inJ0142 + inJ0147).ToString
                    ' J0151, J0152, J0181 and J0182 are recomputed inline and must match the
                    ' variables that feed J0191 and J0192.
                    strSQL += ",J0151 =  " & (outJ0138 + outJ0148).ToString
                    strSQL += ",J0152 =  " & (outJ0139 + outJ0149).ToString
                    strSQL += ",J0163 =  " & (inJ0161 - inJ0162 - inJ0165 - inJ0166).ToString
                    strSQL += ",J0168 =  " & (inJ0161 - inJ0165).ToString
                    ' J0169 is the value rounded once from the combined rate.
                    strSQL += ",J0169 =  " & outJ0169.ToString
                    strSQL += ",J0173 =  " & (inJ0171 - inJ0172 - inJ0175 - inJ0176).ToString
                    strSQL += ",J0178 =  " & (inJ0171 - inJ0175).ToString
                    strSQL += ",J0179 =  " & (inJ0172 + inJ0177).ToString
                    strSQL += ",J0181 =  " & (outJ0168 + outJ0178).ToString
                    strSQL += ",J0182 =  " & (outJ0169 + outJ0179).ToString
                    ' These grand totals use the out variables, so they follow the subtotal
                    ' formulas only as long as the inline SET expressions above still match them.
                    strSQL += ",J0191 =  " & (outJ0061 + outJ0121 + outJ0151 + outJ0181).ToString
                    strSQL += ",J0192 =  " & (outJ0062 + outJ0122 + outJ0152 + outJ0182).ToString
                    ' When J0191 is zero it writes 0, which avoids dividing by zero. Otherwise it
                    ' writes J0192 / J0191 rounded to 8 places with ROUND_OFF and formatted with
                    ' exactly eight decimals. For example, 300 / 400 is written as 0.75000000.
                    strSQL += ",J0193 =  " & If(outJ0191 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(outJ0192 / outJ0191, 8, enmRoundType.ROUND_OFF)))
                    ' The row is found again by its own PKSEQ, so each UPDATE touches only the row
                    ' just read.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs immediately, before the reader moves on to the next
                    ' row.
                    _database.ExecuteSql(strSQL)

                End While
            End If
            ' Reached after every selected row has been updated, or at once when none matched.
            J07021更 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner one, so the failing step can still be traced.
            Throw New Exception("J07021更 " & ex.Message, ex)
        Finally
            ' Closes the reader on success and on failure alike.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

End Class
