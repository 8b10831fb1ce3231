' Recomputes the derived net and total columns of JISNC11 and JISNC11A for one fiscal year and
' prefecture, then writes them back row by row. A single SELECT joins the two tables on NENDO, TCD
' and HCD. Depending on gikbn1, it limits insurers either to the class's InsurerNumber or to every
' insurer flagged SEL = 1 in 保険者マスタ. For each joined row the raw amounts are read as Decimal,
' per-line nets and group totals are computed in memory, and two UPDATE statements keyed by each
' table's PKSEQ are sent through _database. The class state FiscalYear, PrefectureNumber,
' InsurerNumber and _database must be set before the call, because the query text and both
' executions depend on them.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "更新処理(BRINOVAN)"
    '*************************************************************************
    '処理名:JNC11更
    '機能　:JNC11のデータを更新します。
    '引数　:gikbn1●区分
    '戻値　:True       :成功
    '       False      :失敗
    '作成　:2015/12/10
    '更新　:2015/12/25
    '備考1:2015/12/25　J511未記入の場合、J1011とJ1031に+-0で書き込まれていた。
    '　　：　J4011～とJ5011～の追加修正。新たに追加された項目はゼロ扱いする。
    '*************************************************************************
    Public Function JNC11更(
               ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it on both success and
        ' failure. It stays Nothing if ExecuteSql2 throws before returning a reader.
        Dim tmpOdbcDataReader As OdbcDataReader = Nothing
        ' The result starts as False and becomes True only after every selected row has been
        ' processed. Any failure on the way leaves through the Catch as an exception, so a caller
        ' never actually receives False from this method.
        JNC11更 = False

        ' Every column is aliased with a tb1_ or tb2_ prefix so the reader can fetch same-named
        ' columns from both tables by unique names; PKSEQ, for example, is needed once per table
        ' for the two UPDATEs. The order of this list does not matter, because the loop reads
        ' values by alias rather than by ordinal.
        Dim strSQL As String = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb2.PKSEQ as tb2_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' JISNC11 amounts for groups J1 to J5 (J5 is listed before J4). Within each line, the 1, 2
        ' and 6 suffixed columns are the inputs the loop reads, and the 3 suffixed columns and the
        ' x091 to x096 totals are the values the UPDATE rewrites.
        strSQL &= ",tb1.J1011 as tb1_J1011"
        strSQL &= ",tb1.J1012 as tb1_J1012"
        strSQL &= ",tb1.J1013 as tb1_J1013"
        strSQL &= ",tb1.J1016 as tb1_J1016"
        strSQL &= ",tb1.J1021 as tb1_J1021"
        strSQL &= ",tb1.J1022 as tb1_J1022"
        strSQL &= ",tb1.J1023 as tb1_J1023"
        strSQL &= ",tb1.J1026 as tb1_J1026"
        strSQL &= ",tb1.J1032 as tb1_J1032"
        strSQL &= ",tb1.J1033 as tb1_J1033"
        strSQL &= ",tb1.J1036 as tb1_J1036"
        strSQL &= ",tb1.J1041 as tb1_J1041"
        strSQL &= ",tb1.J1042 as tb1_J1042"
        strSQL &= ",tb1.J1043 as tb1_J1043"
        strSQL &= ",tb1.J1046 as tb1_J1046"
        strSQL &= ",tb1.J1051 as tb1_J1051"
        strSQL &= ",tb1.J1052 as tb1_J1052"
        strSQL &= ",tb1.J1053 as tb1_J1053"
        strSQL &= ",tb1.J1056 as tb1_J1056"
        strSQL &= ",tb1.J1061 as tb1_J1061"
        strSQL &= ",tb1.J1062 as tb1_J1062"
        strSQL &= ",tb1.J1063 as tb1_J1063"
        strSQL &= ",tb1.J1066 as tb1_J1066"
        strSQL &= ",tb1.J1081 as tb1_J1081"
        strSQL &= ",tb1.J1082 as tb1_J1082"
        strSQL &= ",tb1.J1083 as tb1_J1083"
        strSQL &= ",tb1.J1086 as tb1_J1086"
        strSQL &= ",tb1.J1091 as tb1_J1091"
        strSQL &= ",tb1.J1092 as tb1_J1092"
        strSQL &= ",tb1.J1093 as tb1_J1093"
        strSQL &= ",tb1.J1096 as tb1_J1096"
        strSQL &= ",tb1.J2011 as tb1_J2011"
        strSQL &= ",tb1.J2012 as tb1_J2012"
        strSQL &= ",tb1.J2013 as tb1_J2013"
        strSQL &= ",tb1.J2016 as tb1_J2016"
        strSQL &= ",tb1.J2021 as tb1_J2021"
        strSQL &= ",tb1.J2022 as tb1_J2022"
        strSQL &= ",tb1.J2023 as tb1_J2023"
        strSQL &= ",tb1.J2026 as tb1_J2026"
        strSQL &= ",tb1.J2032 as tb1_J2032"
        strSQL &= ",tb1.J2033 as tb1_J2033"
        strSQL &= ",tb1.J2036 as tb1_J2036"
        strSQL &= ",tb1.J2061 as tb1_J2061"
        strSQL &= ",tb1.J2062 as tb1_J2062"
        strSQL &= ",tb1.J2063 as tb1_J2063"
        strSQL &= ",tb1.J2066 as tb1_J2066"
        strSQL &= ",tb1.J2081 as tb1_J2081"
        strSQL &= ",tb1.J2082 as tb1_J2082"
        strSQL &= ",tb1.J2083 as tb1_J2083"
        strSQL &= ",tb1.J2086 as tb1_J2086"
        strSQL &= ",tb1.J2091 as tb1_J2091"
        strSQL &= ",tb1.J2092 as tb1_J2092"
        strSQL &= ",tb1.J2093 as tb1_J2093"
        strSQL &= ",tb1.J2096 as tb1_J2096"
        strSQL &= ",tb1.J3011 as tb1_J3011"
        strSQL &= ",tb1.J3012 as tb1_J3012"
        strSQL &= ",tb1.J3013 as tb1_J3013"
        strSQL &= ",tb1.J3016 as tb1_J3016"
        strSQL &= ",tb1.J3021 as tb1_J3021"
        strSQL &= ",tb1.J3022 as tb1_J3022"
        strSQL &= ",tb1.J3023 as tb1_J3023"
        strSQL &= ",tb1.J3026 as tb1_J3026"
        strSQL &= ",tb1.J3032 as tb1_J3032"
        strSQL &= ",tb1.J3033 as tb1_J3033"
        strSQL &= ",tb1.J3036 as tb1_J3036"
        strSQL &= ",tb1.J3061 as tb1_J3061"
        strSQL &= ",tb1.J3062 as tb1_J3062"
        strSQL &= ",tb1.J3063 as tb1_J3063"
        strSQL &= ",tb1.J3066 as tb1_J3066"
        strSQL &= ",tb1.J3081 as tb1_J3081"
        strSQL &= ",tb1.J3082 as tb1_J3082"
        strSQL &= ",tb1.J3083 as tb1_J3083"
        strSQL &= ",tb1.J3086 as tb1_J3086"
        strSQL &= ",tb1.J3091 as tb1_J3091"
        strSQL &= ",tb1.J3092 as tb1_J3092"
        strSQL &= ",tb1.J3093 as tb1_J3093"
        strSQL &= ",tb1.J3096 as tb1_J3096"
        strSQL &= ",tb1.J5011 as tb1_J5011"
        strSQL &= ",tb1.J5012 as tb1_J5012"
        strSQL &= ",tb1.J5013 as tb1_J5013"
        strSQL &= ",tb1.J5016 as tb1_J5016"
        strSQL &= ",tb1.J5021 as tb1_J5021"
        strSQL &= ",tb1.J5022 as tb1_J5022"
        strSQL &= ",tb1.J5023 as tb1_J5023"
        strSQL &= ",tb1.J5026 as tb1_J5026"
        strSQL &= ",tb1.J5032 as tb1_J5032"
        strSQL &= ",tb1.J5033 as tb1_J5033"
        strSQL &= ",tb1.J5036 as tb1_J5036"
        strSQL &= ",tb1.J5061 as tb1_J5061"
        strSQL &= ",tb1.J5062 as tb1_J5062"
        strSQL &= ",tb1.J5063 as tb1_J5063"
        strSQL &= ",tb1.J5066 as tb1_J5066"
        strSQL &= ",tb1.J5081 as tb1_J5081"
        strSQL &= ",tb1.J5082 as tb1_J5082"
        strSQL &= ",tb1.J5083 as tb1_J5083"
        strSQL &= ",tb1.J5086 as tb1_J5086"
        strSQL &= ",tb1.J5091 as tb1_J5091"
        strSQL &= ",tb1.J5092 as tb1_J5092"
        strSQL &= ",tb1.J5093 as tb1_J5093"
        strSQL &= ",tb1.J5096 as tb1_J5096"
        strSQL &= ",tb1.J4011 as tb1_J4011"
        strSQL &= ",tb1.J4012 as tb1_J4012"
        strSQL &= ",tb1.J4013 as tb1_J4013"
        strSQL &= ",tb1.J4016 as tb1_J4016"
        strSQL &= ",tb1.J4021 as tb1_J4021"
        strSQL &= ",tb1.J4022 as tb1_J4022"
        strSQL &= ",tb1.J4023 as tb1_J4023"
        strSQL &= ",tb1.J4026 as tb1_J4026"
        strSQL &= ",tb1.J4032 as tb1_J4032"
        strSQL &= ",tb1.J4033 as tb1_J4033"
        strSQL &= ",tb1.J4036 as tb1_J4036"
        strSQL &= ",tb1.J4061 as tb1_J4061"
        strSQL &= ",tb1.J4062 as tb1_J4062"
        strSQL &= ",tb1.J4063 as tb1_J4063"
        strSQL &= ",tb1.J4066 as tb1_J4066"
        strSQL &= ",tb1.J4081 as tb1_J4081"
        strSQL &= ",tb1.J4082 as tb1_J4082"
        strSQL &= ",tb1.J4083 as tb1_J4083"
        strSQL &= ",tb1.J4086 as tb1_J4086"
        strSQL &= ",tb1.J4091 as tb1_J4091"
        strSQL &= ",tb1.J4092 as tb1_J4092"
        strSQL &= ",tb1.J4093 as tb1_J4093"
        strSQL &= ",tb1.J4096 as tb1_J4096"
        ' JISNC11A amounts: the sub-lines J1101 to J1136, which feed the J106x totals written to
        ' JISNC11, and the J6 and J7 groups, whose nets and totals are written back to JISNC11A
        ' itself.
        strSQL &= ",tb2.J1101 as tb2_J1101"
        strSQL &= ",tb2.J1102 as tb2_J1102"
        strSQL &= ",tb2.J1103 as tb2_J1103"
        strSQL &= ",tb2.J1106 as tb2_J1106"
        strSQL &= ",tb2.J1111 as tb2_J1111"
        strSQL &= ",tb2.J1112 as tb2_J1112"
        strSQL &= ",tb2.J1113 as tb2_J1113"
        strSQL &= ",tb2.J1116 as tb2_J1116"
        strSQL &= ",tb2.J1121 as tb2_J1121"
        strSQL &= ",tb2.J1122 as tb2_J1122"
        strSQL &= ",tb2.J1123 as tb2_J1123"
        strSQL &= ",tb2.J1126 as tb2_J1126"
        strSQL &= ",tb2.J1131 as tb2_J1131"
        strSQL &= ",tb2.J1132 as tb2_J1132"
        strSQL &= ",tb2.J1133 as tb2_J1133"
        strSQL &= ",tb2.J1136 as tb2_J1136"
        strSQL &= ",tb2.J6011 as tb2_J6011"
        strSQL &= ",tb2.J6012 as tb2_J6012"
        strSQL &= ",tb2.J6013 as tb2_J6013"
        strSQL &= ",tb2.J6016 as tb2_J6016"
        strSQL &= ",tb2.J6021 as tb2_J6021"
        strSQL &= ",tb2.J6022 as tb2_J6022"
        strSQL &= ",tb2.J6023 as tb2_J6023"
        strSQL &= ",tb2.J6026 as tb2_J6026"
        strSQL &= ",tb2.J6032 as tb2_J6032"
        strSQL &= ",tb2.J6033 as tb2_J6033"
        strSQL &= ",tb2.J6036 as tb2_J6036"
        strSQL &= ",tb2.J6061 as tb2_J6061"
        strSQL &= ",tb2.J6062 as tb2_J6062"
        strSQL &= ",tb2.J6063 as tb2_J6063"
        strSQL &= ",tb2.J6066 as tb2_J6066"
        strSQL &= ",tb2.J6081 as tb2_J6081"
        strSQL &= ",tb2.J6082 as tb2_J6082"
        strSQL &= ",tb2.J6083 as tb2_J6083"
        strSQL &= ",tb2.J6086 as tb2_J6086"
        strSQL &= ",tb2.J6091 as tb2_J6091"
        strSQL &= ",tb2.J6092 as tb2_J6092"
        strSQL &= ",tb2.J6093 as tb2_J6093"
        strSQL &= ",tb2.J6096 as tb2_J6096"
        strSQL &= ",tb2.J7011 as tb2_J7011"
        strSQL &= ",tb2.J7012 as tb2_J7012"
        strSQL &= ",tb2.J7013 as tb2_J7013"
        strSQL &= ",tb2.J7016 as tb2_J7016"
        strSQL &= ",tb2.J7021 as tb2_J7021"
        strSQL &= ",tb2.J7022 as tb2_J7022"
        strSQL &= ",tb2.J7023 as tb2_J7023"
        strSQL &= ",tb2.J7026 as tb2_J7026"
        strSQL &= ",tb2.J7032 as tb2_J7032"
        strSQL &= ",tb2.J7033 as tb2_J7033"
        strSQL &= ",tb2.J7036 as tb2_J7036"
        strSQL &= ",tb2.J7061 as tb2_J7061"
        strSQL &= ",tb2.J7062 as tb2_J7062"
        strSQL &= ",tb2.J7063 as tb2_J7063"
        strSQL &= ",tb2.J7066 as tb2_J7066"
        strSQL &= ",tb2.J7081 as tb2_J7081"
        strSQL &= ",tb2.J7082 as tb2_J7082"
        strSQL &= ",tb2.J7083 as tb2_J7083"
        strSQL &= ",tb2.J7086 as tb2_J7086"
        strSQL &= ",tb2.J7091 as tb2_J7091"
        strSQL &= ",tb2.J7092 as tb2_J7092"
        strSQL &= ",tb2.J7093 as tb2_J7093"
        strSQL &= ",tb2.J7096 as tb2_J7096"
        ' The where clause below also limits tb1.HCD to the range 001 through 887 inclusive. It
        ' then restates the three join keys, which adds no restriction beyond the join itself.
        strSQL &= " from JISNC11 as tb1"
        ' Because this is an inner join, a JISNC11 row with no JISNC11A row of the same NENDO, TCD
        ' and HCD is not selected and so is not recalculated. If several JISNC11A rows share those
        ' keys, the JISNC11 row appears once per pair and is updated each time, and the last pair
        ' read decides its stored values.
        strSQL &= " inner join JISNC11A as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' gikbn1 is spliced in as a literal so that only one branch of the OR can hold. With
        ' gikbn1 = 0 the text reads (HCD = InsurerNumber and 0 = 0) or (SEL = 1 and 0 = 1), so
        ' only the current insurer is processed. With gikbn1 = 1 it flips, and every insurer whose
        ' master row has SEL = 1 is processed. Any other value makes both branches false and
        ' selects nothing, yet the method still returns True. An insurer without a master row gets
        ' NULL from the subquery, which never equals 1. FiscalYear is quoted as text, while TCD
        ' and HCD are compared unquoted.
        strSQL = strSQL & " " _
            & " where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
            & " and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD) " _
            & " = 1 " _
            & " and   " & gikbn1.ToString & "= 1)) " _
            & " and  tb1.HCD between 001 and 887" _
            & " and  tb1.NENDO = tb2.NENDO " _
            & " and  tb1.TCD = tb2.TCD " _
            & " and  tb1.HCD = tb2.HCD"
        ' Everything from the query to the last UPDATE runs inside this block, so a failure at any
        ' stage is reported through the single Catch below.
        Try
            Dim strUpdSQL As String
            ' ExecuteSql2 returns an OdbcDataReader over the joined rows. The UPDATEs below are
            ' issued through ExecuteSql while this reader is still being read, one pair of
            ' statements per row.
            tmpOdbcDataReader = _database.ExecuteSql2(strSQL)  '選択SQL(JNC11)
            ' When nothing matches, the loop is skipped and the method still returns True, so an
            ' empty selection is not treated as an error.
            If tmpOdbcDataReader.HasRows = True Then
                ' Each pass handles one joined JISNC11/JISNC11A pair. Values are converted with
                ' CDec, and a NULL column arrives as DBNull, which CDec cannot convert. That
                ' exception ends the whole run through the Catch after the UPDATEs for earlier
                ' rows have already been sent. A misspelled alias makes the reader's name lookup
                ' throw in the same way.
                While tmpOdbcDataReader.Read
                    '読込値
                    Dim j1011 As Decimal = CDec(tmpOdbcDataReader("tb1_J1011"))
                    Dim j1012 As Decimal = CDec(tmpOdbcDataReader("tb1_J1012"))
                    Dim j1016 As Decimal = CDec(tmpOdbcDataReader("tb1_J1016"))
                    Dim j1021 As Decimal = CDec(tmpOdbcDataReader("tb1_J1021"))
                    Dim j1022 As Decimal = CDec(tmpOdbcDataReader("tb1_J1022"))
                    Dim j1026 As Decimal = CDec(tmpOdbcDataReader("tb1_J1026"))
                    Dim j1032 As Decimal = CDec(tmpOdbcDataReader("tb1_J1032"))
                    Dim j1036 As Decimal = CDec(tmpOdbcDataReader("tb1_J1036"))
                    Dim j1041 As Decimal = CDec(tmpOdbcDataReader("tb1_J1041"))
                    Dim j1042 As Decimal = CDec(tmpOdbcDataReader("tb1_J1042"))
                    Dim j1046 As Decimal = CDec(tmpOdbcDataReader("tb1_J1046"))
                    Dim j1101 As Decimal = CDec(tmpOdbcDataReader("tb2_J1101"))
                    Dim j1102 As Decimal = CDec(tmpOdbcDataReader("tb2_J1102"))
                    Dim j1106 As Decimal = CDec(tmpOdbcDataReader("tb2_J1106"))
                    Dim j1111 As Decimal = CDec(tmpOdbcDataReader("tb2_J1111"))
                    Dim j1112 As Decimal = CDec(tmpOdbcDataReader("tb2_J1112"))
                    Dim j1116 As Decimal = CDec(tmpOdbcDataReader("tb2_J1116"))
                    Dim j1121 As Decimal = CDec(tmpOdbcDataReader("tb2_J1121"))
                    Dim j1122 As Decimal = CDec(tmpOdbcDataReader("tb2_J1122"))
                    Dim j1126 As Decimal = CDec(tmpOdbcDataReader("tb2_J1126"))
                    Dim j1131 As Decimal = CDec(tmpOdbcDataReader("tb2_J1131"))
                    Dim j1132 As Decimal = CDec(tmpOdbcDataReader("tb2_J1132"))
                    Dim j1136 As Decimal = CDec(tmpOdbcDataReader("tb2_J1136"))
                    Dim j1051 As Decimal = CDec(tmpOdbcDataReader("tb1_J1051"))
                    Dim j1052 As Decimal = CDec(tmpOdbcDataReader("tb1_J1052"))
                    Dim j1056 As Decimal = CDec(tmpOdbcDataReader("tb1_J1056"))
                    Dim j1081 As Decimal = CDec(tmpOdbcDataReader("tb1_J1081"))
                    Dim j1082 As Decimal = CDec(tmpOdbcDataReader("tb1_J1082"))
                    Dim j1086 As Decimal = CDec(tmpOdbcDataReader("tb1_J1086"))
                    Dim j6011 As Decimal = CDec(tmpOdbcDataReader("tb2_J6011"))
                    Dim j6012 As Decimal = CDec(tmpOdbcDataReader("tb2_J6012"))
                    Dim j6016 As Decimal = CDec(tmpOdbcDataReader("tb2_J6016"))
                    Dim j6021 As Decimal = CDec(tmpOdbcDataReader("tb2_J6021"))
                    Dim j6022 As Decimal = CDec(tmpOdbcDataReader("tb2_J6022"))
                    Dim j6026 As Decimal = CDec(tmpOdbcDataReader("tb2_J6026"))
                    Dim j6032 As Decimal = CDec(tmpOdbcDataReader("tb2_J6032"))
                    Dim j6036 As Decimal = CDec(tmpOdbcDataReader("tb2_J6036"))
                    Dim j6061 As Decimal = CDec(tmpOdbcDataReader("tb2_J6061"))
                    Dim j6062 As Decimal = CDec(tmpOdbcDataReader("tb2_J6062"))
                    Dim j6066 As Decimal = CDec(tmpOdbcDataReader("tb2_J6066"))
                    Dim j6081 As Decimal = CDec(tmpOdbcDataReader("tb2_J6081"))
                    Dim j6082 As Decimal = CDec(tmpOdbcDataReader("tb2_J6082"))
                    Dim j6086 As Decimal = CDec(tmpOdbcDataReader("tb2_J6086"))
                    Dim j2011 As Decimal = CDec(tmpOdbcDataReader("tb1_J2011"))
                    Dim j2012 As Decimal = CDec(tmpOdbcDataReader("tb1_J2012"))
                    Dim j2016 As Decimal = CDec(tmpOdbcDataReader("tb1_J2016"))
                    Dim j2021 As Decimal = CDec(tmpOdbcDataReader("tb1_J2021"))
                    Dim j2022 As Decimal = CDec(tmpOdbcDataReader("tb1_J2022"))
                    Dim j2026 As Decimal = CDec(tmpOdbcDataReader("tb1_J2026"))
                    Dim j2032 As Decimal = CDec(tmpOdbcDataReader("tb1_J2032"))
                    Dim j2036 As Decimal = CDec(tmpOdbcDataReader("tb1_J2036"))
                    Dim j2061 As Decimal = CDec(tmpOdbcDataReader("tb1_J2061"))
                    Dim j2062 As Decimal = CDec(tmpOdbcDataReader("tb1_J2062"))
                    Dim j2066 As Decimal = CDec(tmpOdbcDataReader("tb1_J2066"))
                    Dim j2081 As Decimal = CDec(tmpOdbcDataReader("tb1_J2081"))
                    Dim j2082 As Decimal = CDec(tmpOdbcDataReader("tb1_J2082"))
                    Dim j2086 As Decimal = CDec(tmpOdbcDataReader("tb1_J2086"))
                    Dim j7011 As Decimal = CDec(tmpOdbcDataReader("tb2_J7011"))
                    Dim j7012 As Decimal = CDec(tmpOdbcDataReader("tb2_J7012"))
                    Dim j7016 As Decimal = CDec(tmpOdbcDataReader("tb2_J7016"))
                    Dim j7021 As Decimal = CDec(tmpOdbcDataReader("tb2_J7021"))
                    Dim j7022 As Decimal = CDec(tmpOdbcDataReader("tb2_J7022"))
                    Dim j7026 As Decimal = CDec(tmpOdbcDataReader("tb2_J7026"))
                    Dim j7032 As Decimal = CDec(tmpOdbcDataReader("tb2_J7032"))
                    Dim j7036 As Decimal = CDec(tmpOdbcDataReader("tb2_J7036"))
                    Dim j7061 As Decimal = CDec(tmpOdbcDataReader("tb2_J7061"))
                    Dim j7062 As Decimal = CDec(tmpOdbcDataReader("tb2_J7062"))
                    Dim j7066 As Decimal = CDec(tmpOdbcDataReader("tb2_J7066"))
                    Dim j7081 As Decimal = CDec(tmpOdbcDataReader("tb2_J7081"))
                    Dim j7082 As Decimal = CDec(tmpOdbcDataReader("tb2_J7082"))
                    Dim j7086 As Decimal = CDec(tmpOdbcDataReader("tb2_J7086"))
                    Dim j3011 As Decimal = CDec(tmpOdbcDataReader("tb1_J3011"))
                    Dim j3012 As Decimal = CDec(tmpOdbcDataReader("tb1_J3012"))
                    Dim j3016 As Decimal = CDec(tmpOdbcDataReader("tb1_J3016"))
                    Dim j3021 As Decimal = CDec(tmpOdbcDataReader("tb1_J3021"))
                    Dim j3022 As Decimal = CDec(tmpOdbcDataReader("tb1_J3022"))
                    Dim j3026 As Decimal = CDec(tmpOdbcDataReader("tb1_J3026"))
                    Dim j3032 As Decimal = CDec(tmpOdbcDataReader("tb1_J3032"))
                    Dim j3036 As Decimal = CDec(tmpOdbcDataReader("tb1_J3036"))
                    Dim j3061 As Decimal = CDec(tmpOdbcDataReader("tb1_J3061"))
                    Dim j3062 As Decimal = CDec(tmpOdbcDataReader("tb1_J3062"))
                    Dim j3066 As Decimal = CDec(tmpOdbcDataReader("tb1_J3066"))
                    Dim j3081 As Decimal = CDec(tmpOdbcDataReader("tb1_J3081"))
                    Dim j3082 As Decimal = CDec(tmpOdbcDataReader("tb1_J3082"))
                    Dim j3086 As Decimal = CDec(tmpOdbcDataReader("tb1_J3086"))
                    Dim j5011 As Decimal = CDec(tmpOdbcDataReader("tb1_J5011"))
                    Dim j5012 As Decimal = CDec(tmpOdbcDataReader("tb1_J5012"))
                    Dim j5016 As Decimal = CDec(tmpOdbcDataReader("tb1_J5016"))
                    Dim j5021 As Decimal = CDec(tmpOdbcDataReader("tb1_J5021"))
                    Dim j5022 As Decimal = CDec(tmpOdbcDataReader("tb1_J5022"))
                    Dim j5026 As Decimal = CDec(tmpOdbcDataReader("tb1_J5026"))
                    Dim j5032 As Decimal = CDec(tmpOdbcDataReader("tb1_J5032"))
                    Dim j5036 As Decimal = CDec(tmpOdbcDataReader("tb1_J5036"))
                    Dim j5061 As Decimal = CDec(tmpOdbcDataReader("tb1_J5061"))
                    Dim j5062 As Decimal = CDec(tmpOdbcDataReader("tb1_J5062"))
                    Dim j5066 As Decimal = CDec(tmpOdbcDataReader("tb1_J5066"))
                    Dim j5081 As Decimal = CDec(tmpOdbcDataReader("tb1_J5081"))
                    Dim j5082 As Decimal = CDec(tmpOdbcDataReader("tb1_J5082"))
                    Dim j5086 As Decimal = CDec(tmpOdbcDataReader("tb1_J5086"))
                    Dim j4011 As Decimal = CDec(tmpOdbcDataReader("tb1_J4011"))
                    Dim j4012 As Decimal = CDec(tmpOdbcDataReader("tb1_J4012"))
                    Dim j4016 As Decimal = CDec(tmpOdbcDataReader("tb1_J4016"))
                    Dim j4021 As Decimal = CDec(tmpOdbcDataReader("tb1_J4021"))
                    Dim j4022 As Decimal = CDec(tmpOdbcDataReader("tb1_J4022"))
                    Dim j4026 As Decimal = CDec(tmpOdbcDataReader("tb1_J4026"))
                    Dim j4032 As Decimal = CDec(tmpOdbcDataReader("tb1_J4032"))
                    Dim j4036 As Decimal = CDec(tmpOdbcDataReader("tb1_J4036"))
                    Dim j4061 As Decimal = CDec(tmpOdbcDataReader("tb1_J4061"))
                    Dim j4062 As Decimal = CDec(tmpOdbcDataReader("tb1_J4062"))
                    Dim j4066 As Decimal = CDec(tmpOdbcDataReader("tb1_J4066"))
                    Dim j4081 As Decimal = CDec(tmpOdbcDataReader("tb1_J4081"))
                    Dim j4082 As Decimal = CDec(tmpOdbcDataReader("tb1_J4082"))
                    Dim j4086 As Decimal = CDec(tmpOdbcDataReader("tb1_J4086"))

                    '差引額・合計額
                    Dim net1013 As Decimal = j1011 - j1012 - j1016                                  'J1011-J1012-J1016=J1013
                    ' Every x033 line has no first amount read, so its net starts from 0. For
                    ' example, J1032 = 20 and J1036 = 5 give J1033 = 0 - 20 - 5 = -25. Every other
                    ' net is the first amount minus the 2 and 6 amounts, so J1011 = 1000, J1012 =
                    ' 300 and J1016 = 50 give J1013 = 650.
                    Dim net1033 As Decimal = 0 - j1032 - j1036                                      '(0)-J1032-J1036=J1033
                    Dim net1043 As Decimal = j1041 - j1042 - j1046                                  'J1041-J1042-J1046=J1043
                    Dim net1103 As Decimal = j1101 - j1102 - j1106                                  'J1101-J1102-J1106=J1103
                    Dim net1113 As Decimal = j1111 - j1112 - j1116                                  'J1111-J1112-J1116=J1113
                    Dim net1123 As Decimal = j1121 - j1122 - j1126                                  'J1121-J1122-J1126=J1123
                    Dim net1133 As Decimal = j1131 - j1132 - j1136                                  'J1131-J1132-J1136=J1133
                    Dim net1053 As Decimal = j1051 - j1052 - j1056                                  'J1051-J1052-J1056=J1053
                    ' The J106x totals combine JISNC11's J104x and J105x lines with the four
                    ' JISNC11A sub-lines J110x to J113x, summing like-suffixed amounts. For
                    ' example, J1041 = 100, J1051 = 50, J1101 = 30 and zero for the other three
                    ' first amounts give J1061 = 180.
                    Dim sum1061 As Decimal = j1041 + j1101 + j1111 + j1121 + j1131 + j1051          'J1041+J1101+J1111+J1121+J1131+J1051=J1061
                    Dim sum1062 As Decimal = j1042 + j1102 + j1112 + j1122 + j1132 + j1052          'J1042+J1102+J1112+J1122+J1132+J1052=J1062
                    ' Built from the six line nets rather than as sum1061 - sum1062 - sum1066, but
                    ' the two agree because each net is its own first amount minus its 2 and 6
                    ' amounts. For example, 100 - 10 - 5 = 85 and 200 - 20 - 0 = 180 give 265,
                    ' which equals 300 - 30 - 5.
                    Dim sum1063 As Decimal = net1043 + net1103 + net1113 + net1123 + net1133 + net1053  'J1043+J1103+J1113+J1123+J1133+J1053=J1063
                    Dim sum1066 As Decimal = j1046 + j1106 + j1116 + j1126 + j1136 + j1056          'J1046+J1106+J1116+J1126+J1136+J1056=J1066
                    Dim net1083 As Decimal = j1081 - j1082 - j1086                                  'J1081-J1082-J1086=J1083
                    Dim net6013 As Decimal = j6011 - j6012 - j6016                                  'J6011-J6012-J6016=J6013
                    Dim net6033 As Decimal = 0 - j6032 - j6036                                      '(0)-J6032-J6036=J6033
                    Dim net6063 As Decimal = j6061 - j6062 - j6066                                  'J6061-J6062-J6066=J6063
                    Dim net6083 As Decimal = j6081 - j6082 - j6086                                  'J6081-J6082-J6086=J6083
                    Dim net2013 As Decimal = j2011 - j2012 - j2016                                  'J2011-J2012-J2016=J2013
                    Dim net2033 As Decimal = 0 - j2032 - j2036                                      '(0)-J2032-J2036=J2033
                    Dim net2063 As Decimal = j2061 - j2062 - j2066                                  'J2061-J2062-J2066=J2063
                    Dim net2083 As Decimal = j2081 - j2082 - j2086                                  'J2081-J2082-J2086=J2083
                    Dim net7013 As Decimal = j7011 - j7012 - j7016                                  'J7011-J7012-J7016=J7013
                    Dim net7033 As Decimal = 0 - j7032 - j7036                                      '(0)-J7032-J7036=J7033
                    Dim net7063 As Decimal = j7061 - j7062 - j7066                                  'J7061-J7062-J7066=J7063
                    Dim net7083 As Decimal = j7081 - j7082 - j7086                                  'J7081-J7082-J7086=J7083
                    Dim net3013 As Decimal = j3011 - j3012 - j3016                                  'J3011-J3012-J3016=J3013
                    Dim net3033 As Decimal = 0 - j3032 - j3036                                      '(0)-J3032-J3036=J3033
                    Dim net3063 As Decimal = j3061 - j3062 - j3066                                  'J3061-J3062-J3066=J3063
                    Dim net3083 As Decimal = j3081 - j3082 - j3086                                  'J3081-J3082-J3086=J3083
                    Dim net5013 As Decimal = j5011 - j5012 - j5016                                  'J5011-J5012-J5016=J5013
                    Dim net5033 As Decimal = 0 - j5032 - j5036                                      '(0)-J5032-J5036=J5033
                    Dim net5063 As Decimal = j5061 - j5062 - j5066                                  'J5061-J5062-J5066=J5063
                    Dim net5083 As Decimal = j5081 - j5082 - j5086                                  'J5081-J5082-J5086=J5083
                    Dim net4013 As Decimal = j4011 - j4012 - j4016                                  'J4011-J4012-J4016=J4013
                    Dim net4033 As Decimal = 0 - j4032 - j4036                                      '(0)-J4032-J4036=J4033
                    Dim net4063 As Decimal = j4061 - j4062 - j4066                                  'J4061-J4062-J4066=J4063
                    Dim net4083 As Decimal = j4081 - j4082 - j4086                                  'J4081-J4082-J4086=J4083

                    '計算結果を元データに再代入(JISNC11)
                    strUpdSQL = "UPDATE JISNC11 SET "
                    ' Each value is written into the SQL text as a literal by concatenating the
                    ' Decimal result. The 3 suffixed expressions here repeat the net variables
                    ' above rather than using them, while the x093 totals below use the variables.
                    ' A formula change must therefore be made in both places, or a line's stored
                    ' net will disagree with the total built from it.
                    strUpdSQL &= " J1013 =  " & (j1011 - j1012 - j1016)
                    strUpdSQL &= ",J1023 =  " & (j1021 - j1022 - j1026)
                    strUpdSQL &= ",J1033 =  " & (0 - j1032 - j1036)
                    strUpdSQL &= ",J1043 =  " & (j1041 - j1042 - j1046)
                    strUpdSQL &= ",J1053 =  " & (j1051 - j1052 - j1056)
                    ' These totals use JISNC11A amounts taken from the same joined row, so JISNC11
                    ' receives figures derived from the JISNC11A pair it was read with, not from a
                    ' separate lookup.
                    strUpdSQL &= ",J1061 =  " & (j1041 + j1101 + j1111 + j1121 + j1131 + j1051)
                    strUpdSQL &= ",J1062 =  " & (j1042 + j1102 + j1112 + j1122 + j1132 + j1052)
                    strUpdSQL &= ",J1063 =  " & (net1043 + net1103 + net1113 + net1123 + net1133 + net1053)
                    ' The SET list carries no ordering dependency, because every right-hand side
                    ' uses values read from the reader before this statement was built, never
                    ' columns assigned earlier in the same UPDATE.
                    strUpdSQL &= ",J1066 =  " & (j1046 + j1106 + j1116 + j1126 + j1136 + j1056)
                    strUpdSQL &= ",J1083 =  " & (j1081 - j1082 - j1086)
                    strUpdSQL &= ",J1091 =  " & (j1011 + sum1061 + j1081)
                    strUpdSQL &= ",J1092 =  " & (j1012 + j1032 + sum1062 + j1082)
                    ' From the same inputs, J1093 always equals J1091 - J1092 - J1096. For
                    ' example, take J1011 = 1000, J1012 = 300, J1016 = 50, J1032 = 20, J1036 = 5
                    ' and everything else 0. Then J1091 = 1000, J1092 = 320 and J1096 = 55, and
                    ' J1093 = 650 + (-25) = 625 = 1000 - 320 - 55.
                    strUpdSQL &= ",J1093 =  " & (net1013 + net1033 + sum1063 + net1083)
                    strUpdSQL &= ",J1096 =  " & (j1016 + j1036 + sum1066 + j1086)
                    strUpdSQL &= ",J2013 =  " & (j2011 - j2012 - j2016)
                    strUpdSQL &= ",J2023 =  " & (j2021 - j2022 - j2026)
                    strUpdSQL &= ",J2033 =  " & (0 - j2032 - j2036)
                    strUpdSQL &= ",J2063 =  " & (j2061 - j2062 - j2066)
                    strUpdSQL &= ",J2083 =  " & (j2081 - j2082 - j2086)
                    strUpdSQL &= ",J2091 =  " & (j2011 + j2061 + j2081)
                    strUpdSQL &= ",J2092 =  " & (j2012 + j2032 + j2062 + j2082)
                    strUpdSQL &= ",J2093 =  " & (net2013 + net2033 + net2063 + net2083)
                    strUpdSQL &= ",J2096 =  " & (j2016 + j2036 + j2066 + j2086)
                    strUpdSQL &= ",J3013 =  " & (j3011 - j3012 - j3016)
                    strUpdSQL &= ",J3023 =  " & (j3021 - j3022 - j3026)
                    strUpdSQL &= ",J3033 =  " & (0 - j3032 - j3036)
                    strUpdSQL &= ",J3063 =  " & (j3061 - j3062 - j3066)
                    strUpdSQL &= ",J3083 =  " & (j3081 - j3082 - j3086)
                    strUpdSQL &= ",J3091 =  " & (j3011 + j3061 + j3081)
                    strUpdSQL &= ",J3092 =  " & (j3012 + j3032 + j3062 + j3082)
                    strUpdSQL &= ",J3093 =  " & (net3013 + net3033 + net3063 + net3083)
                    strUpdSQL &= ",J3096 =  " & (j3016 + j3036 + j3066 + j3086)
                    ' The J5 columns are set before J4, matching their order in the SELECT. Since
                    ' no expression reads an assigned column, swapping the two blocks would not
                    ' change any stored value.
                    strUpdSQL &= ",J5013 =  " & (j5011 - j5012 - j5016)
                    strUpdSQL &= ",J5023 =  " & (j5021 - j5022 - j5026)
                    strUpdSQL &= ",J5033 =  " & (0 - j5032 - j5036)
                    strUpdSQL &= ",J5063 =  " & (j5061 - j5062 - j5066)
                    strUpdSQL &= ",J5083 =  " & (j5081 - j5082 - j5086)
                    strUpdSQL &= ",J5091 =  " & (j5011 + j5061 + j5081)
                    strUpdSQL &= ",J5092 =  " & (j5012 + j5032 + j5062 + j5082)
                    strUpdSQL &= ",J5093 =  " & (net5013 + net5033 + net5063 + net5083)
                    strUpdSQL &= ",J5096 =  " & (j5016 + j5036 + j5066 + j5086)
                    strUpdSQL &= ",J4013 =  " & (j4011 - j4012 - j4016)
                    strUpdSQL &= ",J4023 =  " & (j4021 - j4022 - j4026)
                    strUpdSQL &= ",J4033 =  " & (0 - j4032 - j4036)
                    strUpdSQL &= ",J4063 =  " & (j4061 - j4062 - j4066)
                    strUpdSQL &= ",J4083 =  " & (j4081 - j4082 - j4086)
                    strUpdSQL &= ",J4091 =  " & (j4011 + j4061 + j4081)
                    strUpdSQL &= ",J4092 =  " & (j4012 + j4032 + j4062 + j4082)
                    strUpdSQL &= ",J4093 =  " & (net4013 + net4033 + net4063 + net4083)
                    strUpdSQL &= ",J4096 =  " & (j4016 + j4036 + j4066 + j4086)
                    ' Only the JISNC11 row whose PKSEQ came back as tb1_PKSEQ is changed, so the
                    ' recalculated figures land on exactly the row that was read. The key is
                    ' appended as unquoted text.
                    strUpdSQL += " where PKSEQ = " & tmpOdbcDataReader("tb1_PKSEQ") & ";"
                    ' Sent immediately for each row. This method opens no transaction of its own,
                    ' so a failure on a later row leaves the earlier rows already rewritten as far
                    ' as this code is concerned.
                    _database.ExecuteSql(strUpdSQL)

                    '計算結果を元データに再代入(JISNC11A)
                    strUpdSQL = "UPDATE JISNC11A SET "
                    ' JISNC11A receives its own sub-line nets and the J6 and J7 group figures. The
                    ' J106x totals that use its J110x to J113x amounts were already written to
                    ' JISNC11 by the statement above.
                    strUpdSQL &= " J1103 =  " & (j1101 - j1102 - j1106)
                    strUpdSQL &= ",J1113 =  " & (j1111 - j1112 - j1116)
                    strUpdSQL &= ",J1123 =  " & (j1121 - j1122 - j1126)
                    strUpdSQL &= ",J1133 =  " & (j1131 - j1132 - j1136)
                    strUpdSQL &= ",J6013 =  " & (j6011 - j6012 - j6016)
                    strUpdSQL &= ",J6023 =  " & (j6021 - j6022 - j6026)
                    strUpdSQL &= ",J6033 =  " & (0 - j6032 - j6036)
                    strUpdSQL &= ",J6063 =  " & (j6061 - j6062 - j6066)
                    strUpdSQL &= ",J6083 =  " & (j6081 - j6082 - j6086)
                    ' The J6 and J7 totals follow the same rule as the J2 to J5 groups. For
                    ' example, J6011 = 300, J6061 = 0 and J6081 = 100 give J6091 = 400, and J6093
                    ' again equals J6091 - J6092 - J6096.
                    strUpdSQL &= ",J6091 =  " & (j6011 + j6061 + j6081)
                    strUpdSQL &= ",J6092 =  " & (j6012 + j6032 + j6062 + j6082)
                    strUpdSQL &= ",J6093 =  " & (net6013 + net6033 + net6063 + net6083)
                    strUpdSQL &= ",J6096 =  " & (j6016 + j6036 + j6066 + j6086)
                    strUpdSQL &= ",J7013 =  " & (j7011 - j7012 - j7016)
                    strUpdSQL &= ",J7023 =  " & (j7021 - j7022 - j7026)
                    strUpdSQL &= ",J7033 =  " & (0 - j7032 - j7036)
                    strUpdSQL &= ",J7063 =  " & (j7061 - j7062 - j7066)
                    strUpdSQL &= ",J7083 =  " & (j7081 - j7082 - j7086)
                    strUpdSQL &= ",J7091 =  " & (j7011 + j7061 + j7081)
                    strUpdSQL &= ",J7092 =  " & (j7012 + j7032 + j7062 + j7082)
                    strUpdSQL &= ",J7093 =  " & (net7013 + net7033 + net7063 + net7083)
                    strUpdSQL &= ",J7096 =  " & (j7016 + j7036 + j7066 + j7086)
                    ' Keyed by the JISNC11A row's own PKSEQ. When several JISNC11A rows share one
                    ' JISNC11 row's keys, each of them is updated once from its own amounts.
                    strUpdSQL += " where PKSEQ = " & tmpOdbcDataReader("tb2_PKSEQ") & ";"
                    ' Issued after the JISNC11 update for the same pair. Since neither statement
                    ' depends on the other's result, the order only affects which table is already
                    ' changed if this second call fails.
                    _database.ExecuteSql(strUpdSQL)
                End While
            End If

            ' Reached only after the reader is exhausted and every UPDATE has been sent, including
            ' the case where no rows matched.
            JNC11更 = True

        Catch ex As Exception
            ' Wraps any failure from the query, a conversion or an update in a new Exception whose
            ' message begins with the method name. The original is kept as InnerException so
            ' callers can still inspect the cause.
            Throw New Exception("JNC11更 " + ex.Message, ex)
        Finally
            ' Closing the reader in Finally happens on success and on failure alike. The Nothing
            ' check covers the case where ExecuteSql2 threw before a reader was assigned.
            If tmpOdbcDataReader IsNot Nothing Then
                tmpOdbcDataReader.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
