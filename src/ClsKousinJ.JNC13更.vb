Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' 特定健診対象者情報更新13
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JNC13更(ByVal gikbn1 As Integer) As Boolean

        ' The method recomputes the derived subtotal columns of JISNC13 from their item columns
        ' and writes them back for every matching row.
        Dim myDR As OdbcDataReader = Nothing
        ' Callers see True or an exception. Every failure inside the Try is rethrown, so this
        ' False never reaches the caller.
        JNC13更 = False

        ' The select returns one flat row per record: PKSEQ and six key columns, then all J
        ' columns of groups 1 to 7. That is 7 + 7 × 24 = 175 items. Each item gets a tb1_ alias,
        ' and the loop looks values up by that alias. A renamed alias must also be renamed in the
        ' matching myDR lookup; otherwise the reader raises IndexOutOfRangeException, which the
        ' Catch rethrows.
        Dim strSQL As String = "select "
        ' PKSEQ is the only key column the loop reads back, and it becomes the WHERE key of every
        ' UPDATE. NENDO, TCD and HCD in the filter are table columns, not these aliases.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' Column names follow J, then a group digit from 1 to 7, then a two-digit row from 01 to
        ' 08, then a suffix from 1 to 3, so J1023 is group 1, row 02, suffix 3. Each group
        ' therefore has 8 × 3 = 24 columns. Rows 04 and 08 are the rows this method rewrites.
        strSQL += ",tb1.J1011 as tb1_J1011"
        strSQL += ",tb1.J1012 as tb1_J1012"
        strSQL += ",tb1.J1013 as tb1_J1013"
        strSQL += ",tb1.J1021 as tb1_J1021"
        strSQL += ",tb1.J1022 as tb1_J1022"
        strSQL += ",tb1.J1023 as tb1_J1023"
        strSQL += ",tb1.J1031 as tb1_J1031"
        strSQL += ",tb1.J1032 as tb1_J1032"
        strSQL += ",tb1.J1033 as tb1_J1033"
        strSQL += ",tb1.J1041 as tb1_J1041"
        strSQL += ",tb1.J1042 as tb1_J1042"
        strSQL += ",tb1.J1043 as tb1_J1043"
        strSQL += ",tb1.J1051 as tb1_J1051"
        strSQL += ",tb1.J1052 as tb1_J1052"
        strSQL += ",tb1.J1053 as tb1_J1053"
        strSQL += ",tb1.J1061 as tb1_J1061"
        strSQL += ",tb1.J1062 as tb1_J1062"
        strSQL += ",tb1.J1063 as tb1_J1063"
        strSQL += ",tb1.J1071 as tb1_J1071"
        strSQL += ",tb1.J1072 as tb1_J1072"
        strSQL += ",tb1.J1073 as tb1_J1073"
        strSQL += ",tb1.J1081 as tb1_J1081"
        strSQL += ",tb1.J1082 as tb1_J1082"
        strSQL += ",tb1.J1083 as tb1_J1083"
        ' Group 2 repeats group 1's 24-column layout with the leading digit changed. Groups 3 to 7
        ' below do the same.
        strSQL += ",tb1.J2011 as tb1_J2011"
        strSQL += ",tb1.J2012 as tb1_J2012"
        strSQL += ",tb1.J2013 as tb1_J2013"
        strSQL += ",tb1.J2021 as tb1_J2021"
        strSQL += ",tb1.J2022 as tb1_J2022"
        strSQL += ",tb1.J2023 as tb1_J2023"
        strSQL += ",tb1.J2031 as tb1_J2031"
        strSQL += ",tb1.J2032 as tb1_J2032"
        strSQL += ",tb1.J2033 as tb1_J2033"
        strSQL += ",tb1.J2041 as tb1_J2041"
        strSQL += ",tb1.J2042 as tb1_J2042"
        strSQL += ",tb1.J2043 as tb1_J2043"
        strSQL += ",tb1.J2051 as tb1_J2051"
        strSQL += ",tb1.J2052 as tb1_J2052"
        strSQL += ",tb1.J2053 as tb1_J2053"
        strSQL += ",tb1.J2061 as tb1_J2061"
        strSQL += ",tb1.J2062 as tb1_J2062"
        strSQL += ",tb1.J2063 as tb1_J2063"
        strSQL += ",tb1.J2071 as tb1_J2071"
        strSQL += ",tb1.J2072 as tb1_J2072"
        strSQL += ",tb1.J2073 as tb1_J2073"
        strSQL += ",tb1.J2081 as tb1_J2081"
        strSQL += ",tb1.J2082 as tb1_J2082"
        strSQL += ",tb1.J2083 as tb1_J2083"
        strSQL += ",tb1.J3011 as tb1_J3011"
        strSQL += ",tb1.J3012 as tb1_J3012"
        strSQL += ",tb1.J3013 as tb1_J3013"
        strSQL += ",tb1.J3021 as tb1_J3021"
        strSQL += ",tb1.J3022 as tb1_J3022"
        strSQL += ",tb1.J3023 as tb1_J3023"
        strSQL += ",tb1.J3031 as tb1_J3031"
        strSQL += ",tb1.J3032 as tb1_J3032"
        strSQL += ",tb1.J3033 as tb1_J3033"
        strSQL += ",tb1.J3041 as tb1_J3041"
        strSQL += ",tb1.J3042 as tb1_J3042"
        strSQL += ",tb1.J3043 as tb1_J3043"
        strSQL += ",tb1.J3051 as tb1_J3051"
        strSQL += ",tb1.J3052 as tb1_J3052"
        strSQL += ",tb1.J3053 as tb1_J3053"
        strSQL += ",tb1.J3061 as tb1_J3061"
        strSQL += ",tb1.J3062 as tb1_J3062"
        strSQL += ",tb1.J3063 as tb1_J3063"
        strSQL += ",tb1.J3071 as tb1_J3071"
        strSQL += ",tb1.J3072 as tb1_J3072"
        strSQL += ",tb1.J3073 as tb1_J3073"
        strSQL += ",tb1.J3081 as tb1_J3081"
        strSQL += ",tb1.J3082 as tb1_J3082"
        strSQL += ",tb1.J3083 as tb1_J3083"
        strSQL += ",tb1.J4011 as tb1_J4011"
        strSQL += ",tb1.J4012 as tb1_J4012"
        strSQL += ",tb1.J4013 as tb1_J4013"
        strSQL += ",tb1.J4021 as tb1_J4021"
        strSQL += ",tb1.J4022 as tb1_J4022"
        strSQL += ",tb1.J4023 as tb1_J4023"
        strSQL += ",tb1.J4031 as tb1_J4031"
        strSQL += ",tb1.J4032 as tb1_J4032"
        strSQL += ",tb1.J4033 as tb1_J4033"
        strSQL += ",tb1.J4041 as tb1_J4041"
        strSQL += ",tb1.J4042 as tb1_J4042"
        strSQL += ",tb1.J4043 as tb1_J4043"
        strSQL += ",tb1.J4051 as tb1_J4051"
        strSQL += ",tb1.J4052 as tb1_J4052"
        strSQL += ",tb1.J4053 as tb1_J4053"
        strSQL += ",tb1.J4061 as tb1_J4061"
        strSQL += ",tb1.J4062 as tb1_J4062"
        strSQL += ",tb1.J4063 as tb1_J4063"
        strSQL += ",tb1.J4071 as tb1_J4071"
        strSQL += ",tb1.J4072 as tb1_J4072"
        strSQL += ",tb1.J4073 as tb1_J4073"
        strSQL += ",tb1.J4081 as tb1_J4081"
        strSQL += ",tb1.J4082 as tb1_J4082"
        strSQL += ",tb1.J4083 as tb1_J4083"
        strSQL += ",tb1.J5011 as tb1_J5011"
        strSQL += ",tb1.J5012 as tb1_J5012"
        strSQL += ",tb1.J5013 as tb1_J5013"
        strSQL += ",tb1.J5021 as tb1_J5021"
        strSQL += ",tb1.J5022 as tb1_J5022"
        strSQL += ",tb1.J5023 as tb1_J5023"
        strSQL += ",tb1.J5031 as tb1_J5031"
        strSQL += ",tb1.J5032 as tb1_J5032"
        strSQL += ",tb1.J5033 as tb1_J5033"
        strSQL += ",tb1.J5041 as tb1_J5041"
        strSQL += ",tb1.J5042 as tb1_J5042"
        strSQL += ",tb1.J5043 as tb1_J5043"
        strSQL += ",tb1.J5051 as tb1_J5051"
        strSQL += ",tb1.J5052 as tb1_J5052"
        strSQL += ",tb1.J5053 as tb1_J5053"
        strSQL += ",tb1.J5061 as tb1_J5061"
        strSQL += ",tb1.J5062 as tb1_J5062"
        strSQL += ",tb1.J5063 as tb1_J5063"
        strSQL += ",tb1.J5071 as tb1_J5071"
        strSQL += ",tb1.J5072 as tb1_J5072"
        strSQL += ",tb1.J5073 as tb1_J5073"
        strSQL += ",tb1.J5081 as tb1_J5081"
        strSQL += ",tb1.J5082 as tb1_J5082"
        strSQL += ",tb1.J5083 as tb1_J5083"
        strSQL += ",tb1.J6011 as tb1_J6011"
        strSQL += ",tb1.J6012 as tb1_J6012"
        strSQL += ",tb1.J6013 as tb1_J6013"
        strSQL += ",tb1.J6021 as tb1_J6021"
        strSQL += ",tb1.J6022 as tb1_J6022"
        strSQL += ",tb1.J6023 as tb1_J6023"
        strSQL += ",tb1.J6031 as tb1_J6031"
        strSQL += ",tb1.J6032 as tb1_J6032"
        strSQL += ",tb1.J6033 as tb1_J6033"
        strSQL += ",tb1.J6041 as tb1_J6041"
        strSQL += ",tb1.J6042 as tb1_J6042"
        strSQL += ",tb1.J6043 as tb1_J6043"
        strSQL += ",tb1.J6051 as tb1_J6051"
        strSQL += ",tb1.J6052 as tb1_J6052"
        strSQL += ",tb1.J6053 as tb1_J6053"
        strSQL += ",tb1.J6061 as tb1_J6061"
        strSQL += ",tb1.J6062 as tb1_J6062"
        strSQL += ",tb1.J6063 as tb1_J6063"
        strSQL += ",tb1.J6071 as tb1_J6071"
        strSQL += ",tb1.J6072 as tb1_J6072"
        strSQL += ",tb1.J6073 as tb1_J6073"
        strSQL += ",tb1.J6081 as tb1_J6081"
        strSQL += ",tb1.J6082 as tb1_J6082"
        strSQL += ",tb1.J6083 as tb1_J6083"
        strSQL += ",tb1.J7011 as tb1_J7011"
        strSQL += ",tb1.J7012 as tb1_J7012"
        strSQL += ",tb1.J7013 as tb1_J7013"
        strSQL += ",tb1.J7021 as tb1_J7021"
        strSQL += ",tb1.J7022 as tb1_J7022"
        strSQL += ",tb1.J7023 as tb1_J7023"
        strSQL += ",tb1.J7031 as tb1_J7031"
        strSQL += ",tb1.J7032 as tb1_J7032"
        strSQL += ",tb1.J7033 as tb1_J7033"
        strSQL += ",tb1.J7041 as tb1_J7041"
        strSQL += ",tb1.J7042 as tb1_J7042"
        strSQL += ",tb1.J7043 as tb1_J7043"
        strSQL += ",tb1.J7051 as tb1_J7051"
        strSQL += ",tb1.J7052 as tb1_J7052"
        strSQL += ",tb1.J7053 as tb1_J7053"
        strSQL += ",tb1.J7061 as tb1_J7061"
        strSQL += ",tb1.J7062 as tb1_J7062"
        strSQL += ",tb1.J7063 as tb1_J7063"
        strSQL += ",tb1.J7071 as tb1_J7071"
        strSQL += ",tb1.J7072 as tb1_J7072"
        strSQL += ",tb1.J7073 as tb1_J7073"
        strSQL += ",tb1.J7081 as tb1_J7081"
        strSQL += ",tb1.J7082 as tb1_J7082"
        strSQL += ",tb1.J7083 as tb1_J7083"
        ' The correlated subquery in the filter below uses the alias tb1 to find the 保険者マスタ row
        ' for the same TCD and HCD, so the alias must stay. If no master row exists, the subquery
        ' yields NULL, NULL = 1 is not true, and that HCD is left out when gikbn1 is 1. FiscalYear
        ' is spliced in as a quoted string, while PrefectureNumber, InsurerNumber and gikbn1 go in
        ' as bare numbers. The range test's literal 001 is the number 1, so HCD must lie between 1
        ' and 887 inclusive.
        strSQL += " from JISNC13 as tb1"
        ' The filter covers one fiscal year and prefecture; gikbn1 picks the insurer scope. With
        ' 0, only the row whose HCD equals InsurerNumber matches. With 1, every HCD whose 保険者マスタ
        ' row has SEL = 1 matches. Any other value matches neither branch, so nothing is updated
        ' and the function still returns True.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
              & " and  tb1.TCD =  " & PrefectureNumber.ToString _
              & "  and  " & "((tb1.HCD =  " & InsurerNumber.ToString _
              & "  and   " & gikbn1.ToString & " = 0)" _
              & " or ( (select SEL from 保険者マスタ where " _
              & " TCD = tb1.TCD " _
              & " and  HCD = tb1.HCD)  = 1 " _
              & " and   " & gikbn1.ToString & "= 1))" _
              & "  and  tb1.HCD between 001 and 887 "


        ' Everything from running the query to the last UPDATE sits inside the Try. Any failure
        ' there is wrapped and rethrown by the Catch, and the reader is closed by the Finally.
        Try

            ' ExecuteSql2 hands back an open OdbcDataReader, which is kept in myDR so the Finally
            ' can dispose it. If this call throws, myDR stays Nothing and the Finally skips
            ' disposal.
            myDR = _database.ExecuteSql2(strSQL)


            ' An empty result skips the loop and still counts as success.
            If myDR.HasRows Then
                ' Each pass handles one row completely before Read moves on: it reads the 105
                ' input values, computes 42 subtotals, then sends a single UPDATE keyed by that
                ' row's PKSEQ.
                While myDR.Read

                    ''選択項目
                    'ⅡSQLより取得　2013年度

                    Dim work_J1011 As Decimal = myDR("tb1_J1011")
                    ' Under Option Strict Off each reader value is converted to Decimal
                    ' implicitly. A NULL column (DBNull) throws InvalidCastException, which ends
                    ' the whole run through the Catch below.
                    Dim work_J1012 As Decimal = myDR("tb1_J1012")
                    ' Rows 01 to 03 give the nine inputs to a group's row 04 subtotals: suffix 1
                    ' feeds x41, suffix 2 feeds x42 and suffix 3 feeds x43.
                    Dim work_J1013 As Decimal = myDR("tb1_J1013")
                    Dim work_J1021 As Decimal = myDR("tb1_J1021")
                    Dim work_J1022 As Decimal = myDR("tb1_J1022")
                    Dim work_J1023 As Decimal = myDR("tb1_J1023")
                    Dim work_J1031 As Decimal = myDR("tb1_J1031")
                    Dim work_J1032 As Decimal = myDR("tb1_J1032")
                    Dim work_J1033 As Decimal = myDR("tb1_J1033")

                    ' Of the x5–x7 items, only x51, x53, x63, x71, x72 and x73 take part in the
                    ' subtotals below.
                    Dim work_J1051 As Decimal = myDR("tb1_J1051")
                    ' x53 enters only the x83 sum.
                    Dim work_J1053 As Decimal = myDR("tb1_J1053")
                    ' x63 is the only row 06 value read, and it enters only the x83 sum, so a
                    ' change to x61 or x62 leaves every result unchanged.
                    Dim work_J1063 As Decimal = myDR("tb1_J1063")
                    ' x71 enters only the x81 sum, next to x41 and x51.
                    Dim work_J1071 As Decimal = myDR("tb1_J1071")
                    ' x72 is the single term added to the x42 subtotal to make x82.
                    Dim work_J1072 As Decimal = myDR("tb1_J1072")
                    ' x73 is the last of the three items added to x43 in the x83 sum.
                    Dim work_J1073 As Decimal = myDR("tb1_J1073")

                    ' Group 2 reads the same fifteen columns as group 1 with the leading digit
                    ' changed: nine from rows 01 to 03 and six from rows 05 to 07. Every later
                    ' group does the same, which makes 7 × 15 = 105 values per row.
                    Dim work_J2011 As Decimal = myDR("tb1_J2011")
                    Dim work_J2012 As Decimal = myDR("tb1_J2012")
                    Dim work_J2013 As Decimal = myDR("tb1_J2013")
                    Dim work_J2021 As Decimal = myDR("tb1_J2021")
                    Dim work_J2022 As Decimal = myDR("tb1_J2022")
                    Dim work_J2023 As Decimal = myDR("tb1_J2023")
                    Dim work_J2031 As Decimal = myDR("tb1_J2031")
                    Dim work_J2032 As Decimal = myDR("tb1_J2032")
                    Dim work_J2033 As Decimal = myDR("tb1_J2033")

                    ' These are group 2's six row 05 to 07 inputs, matching group 1's x51, x53,
                    ' x63, x71, x72 and x73.
                    Dim work_J2051 As Decimal = myDR("tb1_J2051")
                    Dim work_J2053 As Decimal = myDR("tb1_J2053")
                    Dim work_J2063 As Decimal = myDR("tb1_J2063")
                    Dim work_J2071 As Decimal = myDR("tb1_J2071")
                    Dim work_J2072 As Decimal = myDR("tb1_J2072")
                    Dim work_J2073 As Decimal = myDR("tb1_J2073")

                    ' Group 3 lists its fifteen reads in one run without a blank separator, but
                    ' they are the same columns as in groups 1 and 2.
                    Dim work_J3011 As Decimal = myDR("tb1_J3011")
                    Dim work_J3012 As Decimal = myDR("tb1_J3012")
                    Dim work_J3013 As Decimal = myDR("tb1_J3013")
                    Dim work_J3021 As Decimal = myDR("tb1_J3021")
                    Dim work_J3022 As Decimal = myDR("tb1_J3022")
                    Dim work_J3023 As Decimal = myDR("tb1_J3023")
                    Dim work_J3031 As Decimal = myDR("tb1_J3031")
                    Dim work_J3032 As Decimal = myDR("tb1_J3032")
                    Dim work_J3033 As Decimal = myDR("tb1_J3033")
                    Dim work_J3051 As Decimal = myDR("tb1_J3051")
                    Dim work_J3053 As Decimal = myDR("tb1_J3053")
                    Dim work_J3063 As Decimal = myDR("tb1_J3063")
                    Dim work_J3071 As Decimal = myDR("tb1_J3071")
                    Dim work_J3072 As Decimal = myDR("tb1_J3072")
                    Dim work_J3073 As Decimal = myDR("tb1_J3073")

                    ' Group 4 reads the same fifteen columns, from J4011 to J4073.
                    Dim work_J4011 As Decimal = myDR("tb1_J4011")
                    Dim work_J4012 As Decimal = myDR("tb1_J4012")
                    Dim work_J4013 As Decimal = myDR("tb1_J4013")
                    Dim work_J4021 As Decimal = myDR("tb1_J4021")
                    Dim work_J4022 As Decimal = myDR("tb1_J4022")
                    Dim work_J4023 As Decimal = myDR("tb1_J4023")
                    Dim work_J4031 As Decimal = myDR("tb1_J4031")
                    Dim work_J4032 As Decimal = myDR("tb1_J4032")
                    Dim work_J4033 As Decimal = myDR("tb1_J4033")
                    Dim work_J4051 As Decimal = myDR("tb1_J4051")
                    Dim work_J4053 As Decimal = myDR("tb1_J4053")
                    Dim work_J4063 As Decimal = myDR("tb1_J4063")
                    Dim work_J4071 As Decimal = myDR("tb1_J4071")
                    Dim work_J4072 As Decimal = myDR("tb1_J4072")
                    Dim work_J4073 As Decimal = myDR("tb1_J4073")

                    ' Group 5 reads the same fifteen columns, from J5011 to J5073.
                    Dim work_J5011 As Decimal = myDR("tb1_J5011")
                    Dim work_J5012 As Decimal = myDR("tb1_J5012")
                    Dim work_J5013 As Decimal = myDR("tb1_J5013")
                    Dim work_J5021 As Decimal = myDR("tb1_J5021")
                    Dim work_J5022 As Decimal = myDR("tb1_J5022")
                    Dim work_J5023 As Decimal = myDR("tb1_J5023")
                    Dim work_J5031 As Decimal = myDR("tb1_J5031")
                    Dim work_J5032 As Decimal = myDR("tb1_J5032")
                    Dim work_J5033 As Decimal = myDR("tb1_J5033")
                    Dim work_J5051 As Decimal = myDR("tb1_J5051")
                    Dim work_J5053 As Decimal = myDR("tb1_J5053")
                    Dim work_J5063 As Decimal = myDR("tb1_J5063")
                    Dim work_J5071 As Decimal = myDR("tb1_J5071")
                    Dim work_J5072 As Decimal = myDR("tb1_J5072")
                    Dim work_J5073 As Decimal = myDR("tb1_J5073")

                    ' Group 6 reads the same fifteen columns, from J6011 to J6073.
                    Dim work_J6011 As Decimal = myDR("tb1_J6011")
                    Dim work_J6012 As Decimal = myDR("tb1_J6012")
                    Dim work_J6013 As Decimal = myDR("tb1_J6013")
                    Dim work_J6021 As Decimal = myDR("tb1_J6021")
                    Dim work_J6022 As Decimal = myDR("tb1_J6022")
                    Dim work_J6023 As Decimal = myDR("tb1_J6023")
                    Dim work_J6031 As Decimal = myDR("tb1_J6031")
                    Dim work_J6032 As Decimal = myDR("tb1_J6032")
                    Dim work_J6033 As Decimal = myDR("tb1_J6033")
                    Dim work_J6051 As Decimal = myDR("tb1_J6051")
                    Dim work_J6053 As Decimal = myDR("tb1_J6053")
                    Dim work_J6063 As Decimal = myDR("tb1_J6063")
                    Dim work_J6071 As Decimal = myDR("tb1_J6071")
                    Dim work_J6072 As Decimal = myDR("tb1_J6072")
                    Dim work_J6073 As Decimal = myDR("tb1_J6073")

                    ' All 105 reads finish before any sum is computed. A DBNull in one of group
                    ' 7's columns therefore still stops the run before this row's UPDATE is built,
                    ' so this row and every row after it keep their old subtotals.
                    Dim work_J7011 As Decimal = myDR("tb1_J7011")
                    Dim work_J7012 As Decimal = myDR("tb1_J7012")
                    Dim work_J7013 As Decimal = myDR("tb1_J7013")
                    Dim work_J7021 As Decimal = myDR("tb1_J7021")
                    Dim work_J7022 As Decimal = myDR("tb1_J7022")
                    Dim work_J7023 As Decimal = myDR("tb1_J7023")
                    Dim work_J7031 As Decimal = myDR("tb1_J7031")
                    Dim work_J7032 As Decimal = myDR("tb1_J7032")
                    Dim work_J7033 As Decimal = myDR("tb1_J7033")
                    Dim work_J7051 As Decimal = myDR("tb1_J7051")
                    Dim work_J7053 As Decimal = myDR("tb1_J7053")
                    Dim work_J7063 As Decimal = myDR("tb1_J7063")
                    Dim work_J7071 As Decimal = myDR("tb1_J7071")
                    Dim work_J7072 As Decimal = myDR("tb1_J7072")
                    Dim work_J7073 As Decimal = myDR("tb1_J7073")


                    '★指定ID基本健診受診者数での男女別・実施数
                    '40-64歳
                    Dim work_J1041 As Decimal = work_J1011 + work_J1021 + work_J1031
                    ' x42 sums the suffix 2 column of rows 01 to 03. Example: J1012=2, J1022=0,
                    ' J1032=4 gives J1042=6.
                    Dim work_J1042 As Decimal = work_J1012 + work_J1022 + work_J1032
                    ' x43 does the same over suffix 3. Example: J1013=1, J1023=1, J1033=1 gives
                    ' J1043=3.
                    Dim work_J1043 As Decimal = work_J1013 + work_J1023 + work_J1033
                    ' The x81 line sums x41, x51 and x71, with no x61 term. Example: J1011=3,
                    ' J1021=5, J1031=2 gives J1041=10; with J1051=4 and J1071=1, J1081=15.
                    Dim work_J1081 As Decimal = work_J1041 + work_J1051 + work_J1071
                    ' The x82 line is the x42 subtotal plus x72 only.
                    Dim work_J1082 As Decimal = work_J1042 + work_J1072
                    ' The x83 line is the x43 subtotal plus x53, x63 and x73.
                    Dim work_J1083 As Decimal = work_J1043 + work_J1053 + work_J1063 + work_J1073

                    '65-74歳
                    Dim work_J2041 As Decimal = work_J2011 + work_J2021 + work_J2031
                    ' Group 2 x42 example: J2012=4, J2022=1, J2032=1 gives J2042=6.
                    Dim work_J2042 As Decimal = work_J2012 + work_J2022 + work_J2032
                    ' Group 2 x43 example: J2013=2, J2023=2, J2033=0 gives J2043=4.
                    Dim work_J2043 As Decimal = work_J2013 + work_J2023 + work_J2033
                    ' Example: J2041=10, J2051=0, J2071=2 gives J2081=12.
                    Dim work_J2081 As Decimal = work_J2041 + work_J2051 + work_J2071
                    ' Example: J2042=6 and J2072=3 give J2082=9. Neither x52 nor x62 is a term
                    ' here.
                    Dim work_J2082 As Decimal = work_J2042 + work_J2072
                    ' Example: J2043=4, J2053=1, J2063=2, J2073=0 gives J2083=7.
                    Dim work_J2083 As Decimal = work_J2043 + work_J2053 + work_J2063 + work_J2073

                    ' Groups 3 to 7 follow the same formulas as groups 1 and 2.
                    Dim work_J3041 As Decimal = work_J3011 + work_J3021 + work_J3031
                    Dim work_J3042 As Decimal = work_J3012 + work_J3022 + work_J3032
                    Dim work_J3043 As Decimal = work_J3013 + work_J3023 + work_J3033
                    ' Each x81 uses the freshly computed x41 from two lines above, not the stored
                    ' J3041 value, so the computation order inside a group matters.
                    Dim work_J3081 As Decimal = work_J3041 + work_J3051 + work_J3071
                    Dim work_J3082 As Decimal = work_J3042 + work_J3072
                    Dim work_J3083 As Decimal = work_J3043 + work_J3053 + work_J3063 + work_J3073

                    ' Group 4 repeats the six formulas exactly, with every column's leading digit
                    ' set to 4.
                    Dim work_J4041 As Decimal = work_J4011 + work_J4021 + work_J4031
                    Dim work_J4042 As Decimal = work_J4012 + work_J4022 + work_J4032
                    Dim work_J4043 As Decimal = work_J4013 + work_J4023 + work_J4033
                    Dim work_J4081 As Decimal = work_J4041 + work_J4051 + work_J4071
                    Dim work_J4082 As Decimal = work_J4042 + work_J4072
                    Dim work_J4083 As Decimal = work_J4043 + work_J4053 + work_J4063 + work_J4073

                    ' Group 5 repeats the six formulas exactly, with every column's leading digit
                    ' set to 5.
                    Dim work_J5041 As Decimal = work_J5011 + work_J5021 + work_J5031
                    Dim work_J5042 As Decimal = work_J5012 + work_J5022 + work_J5032
                    Dim work_J5043 As Decimal = work_J5013 + work_J5023 + work_J5033
                    Dim work_J5081 As Decimal = work_J5041 + work_J5051 + work_J5071
                    Dim work_J5082 As Decimal = work_J5042 + work_J5072
                    Dim work_J5083 As Decimal = work_J5043 + work_J5053 + work_J5063 + work_J5073

                    ' Group 6 repeats the six formulas exactly, with every column's leading digit
                    ' set to 6.
                    Dim work_J6041 As Decimal = work_J6011 + work_J6021 + work_J6031
                    Dim work_J6042 As Decimal = work_J6012 + work_J6022 + work_J6032
                    Dim work_J6043 As Decimal = work_J6013 + work_J6023 + work_J6033
                    Dim work_J6081 As Decimal = work_J6041 + work_J6051 + work_J6071
                    Dim work_J6082 As Decimal = work_J6042 + work_J6072
                    Dim work_J6083 As Decimal = work_J6043 + work_J6053 + work_J6063 + work_J6073

                    ' Decimal addition throws OverflowException only beyond roughly 7.9 × 10^28.
                    ' Like a cast failure, that would end the run through the Catch.
                    Dim work_J7041 As Decimal = work_J7011 + work_J7021 + work_J7031
                    Dim work_J7042 As Decimal = work_J7012 + work_J7022 + work_J7032
                    Dim work_J7043 As Decimal = work_J7013 + work_J7023 + work_J7033
                    Dim work_J7081 As Decimal = work_J7041 + work_J7051 + work_J7071
                    Dim work_J7082 As Decimal = work_J7042 + work_J7072
                    ' After this line all 42 results for the row exist. A failure while computing
                    ' them therefore leaves the row's stored values untouched, because no SQL has
                    ' been sent yet.
                    Dim work_J7083 As Decimal = work_J7043 + work_J7053 + work_J7063 + work_J7073

                    ' Only the x41–x43 and x81–x83 columns are written, and none of them is read
                    ' as an input, so running this twice gives the same stored values.
                    strSQL = "UPDATE JISNC13 SET "


                    ' CStr formats with the current culture. Whole counts have no decimal
                    ' separator, so the generated SQL keeps plain integer literals.
                    strSQL += " J1041 =  " & CStr(work_J1041)
                    ' The SET list runs group by group, x41 to x43 and then x81 to x83. Each
                    ' target column appears exactly once, so the order does not affect what is
                    ' stored.
                    strSQL += ",J1042 =  " & CStr(work_J1042)
                    strSQL += ",J1043 =  " & CStr(work_J1043)
                    strSQL += ",J1081 =  " & CStr(work_J1081)
                    strSQL += ",J1082 =  " & CStr(work_J1082)
                    strSQL += ",J1083 =  " & CStr(work_J1083)
                    ' Group 2's six assignments start here and mirror group 1's.
                    strSQL += ",J2041 =  " & CStr(work_J2041)
                    strSQL += ",J2042 =  " & CStr(work_J2042)
                    strSQL += ",J2043 =  " & CStr(work_J2043)
                    strSQL += ",J2081 =  " & CStr(work_J2081)
                    strSQL += ",J2082 =  " & CStr(work_J2082)
                    strSQL += ",J2083 =  " & CStr(work_J2083)
                    ' Group 3's six assignments start here and mirror group 1's.
                    strSQL += ",J3041 =  " & CStr(work_J3041)
                    strSQL += ",J3042 =  " & CStr(work_J3042)
                    strSQL += ",J3043 =  " & CStr(work_J3043)
                    strSQL += ",J3081 =  " & CStr(work_J3081)
                    strSQL += ",J3082 =  " & CStr(work_J3082)
                    strSQL += ",J3083 =  " & CStr(work_J3083)
                    ' Group 4's six assignments start here and mirror group 1's.
                    strSQL += ",J4041 =  " & CStr(work_J4041)
                    strSQL += ",J4042 =  " & CStr(work_J4042)
                    strSQL += ",J4043 =  " & CStr(work_J4043)
                    strSQL += ",J4081 =  " & CStr(work_J4081)
                    strSQL += ",J4082 =  " & CStr(work_J4082)
                    strSQL += ",J4083 =  " & CStr(work_J4083)
                    ' Group 5's six assignments start here and mirror group 1's.
                    strSQL += ",J5041 =  " & CStr(work_J5041)
                    strSQL += ",J5042 =  " & CStr(work_J5042)
                    strSQL += ",J5043 =  " & CStr(work_J5043)
                    strSQL += ",J5081 =  " & CStr(work_J5081)
                    strSQL += ",J5082 =  " & CStr(work_J5082)
                    strSQL += ",J5083 =  " & CStr(work_J5083)
                    ' Group 6's six assignments start here and mirror group 1's.
                    strSQL += ",J6041 =  " & CStr(work_J6041)
                    strSQL += ",J6042 =  " & CStr(work_J6042)
                    strSQL += ",J6043 =  " & CStr(work_J6043)
                    strSQL += ",J6081 =  " & CStr(work_J6081)
                    strSQL += ",J6082 =  " & CStr(work_J6082)
                    strSQL += ",J6083 =  " & CStr(work_J6083)
                    ' Group 7's six assignments start here. They bring the statement to 7 × 6 = 42
                    ' assignments.
                    strSQL += ",J7041 =  " & CStr(work_J7041)
                    strSQL += ",J7042 =  " & CStr(work_J7042)
                    strSQL += ",J7043 =  " & CStr(work_J7043)
                    strSQL += ",J7081 =  " & CStr(work_J7081)
                    strSQL += ",J7082 =  " & CStr(work_J7082)
                    ' The last assignment has no trailing comma because the WHERE clause is
                    ' appended directly after it. Adding a column after this line needs a leading
                    ' comma, as every earlier assignment has.
                    strSQL += ",J7083 =  " & CStr(work_J7083)


                    ' PKSEQ picks out the row just read. The UPDATE is issued while myDR is still
                    ' open on that row.
                    strSQL += " where PKSEQ = " & myDR("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as it is read. Rows already updated before a
                    ' later failure are not undone by this method.
                    _database.ExecuteSql(strSQL)

                End While
            End If

            ' This is reached only after every matching row has been updated.
            JNC13更 = True
        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("JNC13更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If myDR IsNot Nothing Then myDR.Dispose()
        End Try

    End Function
End Class
