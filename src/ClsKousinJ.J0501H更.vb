' Recomputes a set of totals and differences in table JISY061 for the class-level FiscalYear and
' PrefectureNumber, and writes them back row by row. One SELECT picks the target rows, and GIKBN1
' decides whether that means the single insurer in InsurerNumber or every insurer flagged in
' 保険者マスタ. For each row, six totals are rebuilt from four other tables through Refer2, and the
' remaining inputs come from the row itself. Differences are then worked out in memory and written
' back with one UPDATE per row, keyed by PKSEQ and run through _database. Option Strict Off is
' what lets the reader's Object values be assigned straight to Decimal variables.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J0501H更
    ''' </summary>
    Public Function J0501H更(ByVal GIKBN1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before something failed.
        Dim readerJ0501 As OdbcDataReader = Nothing

        J0501H更 = False

        Dim strSQL_J0501 As String
        strSQL_J0501 = "select "
        strSQL_J0501 = strSQL_J0501 + " tb1.PKSEQ as tb1_PKSEQ"
        strSQL_J0501 = strSQL_J0501 + ",tb1.NENDO as tb1_NENDO"
        strSQL_J0501 = strSQL_J0501 + ",tb1.TUKI as tb1_TUKI"
        strSQL_J0501 = strSQL_J0501 + ",tb1.TCD as tb1_TCD"
        strSQL_J0501 = strSQL_J0501 + ",tb1.HCD as tb1_HCD"
        strSQL_J0501 = strSQL_J0501 + ",tb1.DIV as tb1_DIV"
        strSQL_J0501 = strSQL_J0501 + ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0011 as tb1_J0011"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0012 as tb1_J0012"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0013 as tb1_J0013"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0016 as tb1_J0016"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0021 as tb1_J0021"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0022 as tb1_J0022"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0023 as tb1_J0023"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0026 as tb1_J0026"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0032 as tb1_J0032"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0042 as tb1_J0042"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0051 as tb1_J0051"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0052 as tb1_J0052"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0053 as tb1_J0053"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0056 as tb1_J0056"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0061 as tb1_J0061"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0062 as tb1_J0062"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0063 as tb1_J0063"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0066 as tb1_J0066"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0071 as tb1_J0071"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0072 as tb1_J0072"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0073 as tb1_J0073"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0076 as tb1_J0076"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0081 as tb1_J0081"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0082 as tb1_J0082"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0083 as tb1_J0083"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0086 as tb1_J0086"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0091 as tb1_J0091"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0092 as tb1_J0092"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0093 as tb1_J0093"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0096 as tb1_J0096"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0101 as tb1_J0101"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0102 as tb1_J0102"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0103 as tb1_J0103"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0106 as tb1_J0106"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0111 as tb1_J0111"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0112 as tb1_J0112"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0113 as tb1_J0113"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0114 as tb1_J0114"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0115 as tb1_J0115"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0121 as tb1_J0121"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0122 as tb1_J0122"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0123 as tb1_J0123"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0124 as tb1_J0124"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0125 as tb1_J0125"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0132 as tb1_J0132"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0142 as tb1_J0142"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0151 as tb1_J0151"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0152 as tb1_J0152"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0153 as tb1_J0153"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0154 as tb1_J0154"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0155 as tb1_J0155"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0161 as tb1_J0161"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0162 as tb1_J0162"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0163 as tb1_J0163"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0164 as tb1_J0164"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0165 as tb1_J0165"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0171 as tb1_J0171"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0172 as tb1_J0172"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0173 as tb1_J0173"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0174 as tb1_J0174"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0175 as tb1_J0175"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0181 as tb1_J0181"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0182 as tb1_J0182"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0183 as tb1_J0183"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0184 as tb1_J0184"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0185 as tb1_J0185"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0191 as tb1_J0191"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0192 as tb1_J0192"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0193 as tb1_J0193"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0194 as tb1_J0194"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0195 as tb1_J0195"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0201 as tb1_J0201"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0202 as tb1_J0202"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0203 as tb1_J0203"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0204 as tb1_J0204"
        strSQL_J0501 = strSQL_J0501 + ",tb1.J0205 as tb1_J0205"
        strSQL_J0501 = strSQL_J0501 + " from JISY061 as tb1"
        ' The filter chooses rows for FiscalYear (compared as a quoted string) and
        ' PrefectureNumber, and GIKBN1 switches between two modes. With 0, only HCD =
        ' InsurerNumber matches. With 1, every HCD whose 保険者マスタ row for the same TCD has SEL = 1
        ' matches. Any other GIKBN1 value makes both branches false, so no rows are read and the
        ' method still returns True. In both modes HCD must also lie in 300..887 (both ends
        ' included), and DIV must equal 1.
        strSQL_J0501 = strSQL_J0501 + "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and " _
            & " (" & "(tb1.HCD =  " & InsurerNumber.ToString & "  and " & "  " & GIKBN1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & GIKBN1.ToString & "= 1)) " _
            & " and " & " tb1.HCD between 300 and 887 " _
            & " and " & " tb1.DIV = 01 "

        Try

            ' The SQL is sent as one concatenated string. FiscalYear, PrefectureNumber,
            ' InsurerNumber and GIKBN1 are embedded as literal text, not as parameters.
            readerJ0501 = _database.ExecuteSql2(strSQL_J0501)

            ' データ取得
            If readerJ0501.HasRows Then

                ' One pass per selected JISY061 row. Every Refer2 lookup below is filtered by that
                ' row's own NENDO, TCD and HCD, so each row's totals come only from its own
                ' insurer's data.
                While readerJ0501.Read

                    '****J0501*****************************************************************************

                    '   J0011　医科・医科分　件数（計） ＝ （JISNC11）（J5011）＋（JISNC11A）（J7011）－（（JISKT223）（J1002）＋（JISKT222）（J3002））
                    Dim J0011 As Decimal = Refer2("JISNC11", "J5011", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISNC11A", "J7011", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         - (Refer2("JISKT223", "J1002", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISKT222", "J3002", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), ""))

                    ' J0012 is taken as stored in the row, not rebuilt from the other tables. It
                    ' only feeds the J0052 difference below.
                    Dim J0012 As Decimal = readerJ0501("tb1_J0012")

                    '   J0013　医科・医科分　点数（計） ＝ （JISNC11）（J5013+J5033）＋（JISNC11A）（J7013+J7033）－（（JISKT223）（J1004+J1024）＋（JISKT222）（J3004+J3024））
                    Dim J0013 As Decimal = Refer2("JISNC11", "J5013+J5033", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISNC11A", "J7013+J7033", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         - (Refer2("JISKT223", "J1004+J1024", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISKT222", "J3004+J3024", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), ""))

                    '   J0016　医科・医科分　決定点数（計） ＝ （JISNC11）（J5016+J5036）＋（JISNC11A）（J7016+J7036）－（（JISKT223）（J1007+J1027）＋（JISKT222）（J3007+J3027））
                    Dim J0016 As Decimal = Refer2("JISNC11", "J5016+J5036", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISNC11A", "J7016+J7036", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         - (Refer2("JISKT223", "J1007+J1027", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISKT222", "J3007+J3027", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), ""))

                    '   J0021　医科・入院分　件数 ＝ （JISNC11）（J5061+J5081）＋（JISNC11A）（J7061+J7081）－（（JISKT223）（J1052+J1072）＋（JISKT222）（J3052+J3072））
                    Dim J0021 As Decimal = Refer2("JISNC11", "J5061+J5081", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISNC11A", "J7061+J7081", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         - (Refer2("JISKT223", "J1052+J1072", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISKT222", "J3052+J3072", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), ""))

                    ' Like J0012, J0022 is read unchanged and used only for the J0062 difference.
                    Dim J0022 As Decimal = readerJ0501("tb1_J0022")

                    '   J0023　医科・入院分　点数 ＝ （JISNC11）（J5063+J5083）＋（JISNC11A）（J7063+J7083）－（（JISKT223）（J1054+J1074）＋（JISKT222）（J3054+J3074））
                    Dim J0023 As Decimal = Refer2("JISNC11", "J5063+J5083", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISNC11A", "J7063+J7083", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         - (Refer2("JISKT223", "J1054+J1074", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISKT222", "J3054+J3074", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), ""))

                    '   J0026　医科・入院分　決定点数（計） ＝ （JISNC11）（J5066+J5086）＋（JISNC11A）（J7066+J7086）－（（JISKT223）（J1057+J1077）＋（JISKT222）（J3057+J3077））
                    Dim J0026 As Decimal = Refer2("JISNC11", "J5066+J5086", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISNC11A", "J7066+J7086", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         - (Refer2("JISKT223", "J1057+J1077", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), "") _
                                         + Refer2("JISKT222", "J3057+J3077", "NENDO = '" & readerJ0501("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readerJ0501("tb1_TCD") & " And " & "HCD" & " = " & readerJ0501("tb1_HCD"), ""))

                    ' These stored columns, and the groups that follow, are plain inputs. Because
                    ' of Option Strict Off they convert implicitly to Decimal; a NULL column would
                    ' fail that conversion and end up in the Catch.
                    Dim J0071 As Decimal = readerJ0501("tb1_J0071")
                    Dim J0072 As Decimal = readerJ0501("tb1_J0072")
                    Dim J0076 As Decimal = readerJ0501("tb1_J0076")

                    Dim J0081 As Decimal = readerJ0501("tb1_J0081")
                    Dim J0082 As Decimal = readerJ0501("tb1_J0082")
                    Dim J0086 As Decimal = readerJ0501("tb1_J0086")

                    Dim J0091 As Decimal = readerJ0501("tb1_J0091")
                    Dim J0092 As Decimal = readerJ0501("tb1_J0092")
                    Dim J0096 As Decimal = readerJ0501("tb1_J0096")

                    Dim J0101 As Decimal = readerJ0501("tb1_J0101")
                    Dim J0102 As Decimal = readerJ0501("tb1_J0102")
                    Dim J0106 As Decimal = readerJ0501("tb1_J0106")

                    Dim J0111 As Decimal = readerJ0501("tb1_J0111")
                    Dim J0112 As Decimal = readerJ0501("tb1_J0112")
                    Dim J0113 As Decimal = readerJ0501("tb1_J0113")
                    Dim J0114 As Decimal = readerJ0501("tb1_J0114")
                    Dim J0115 As Decimal = readerJ0501("tb1_J0115")

                    Dim J0121 As Decimal = readerJ0501("tb1_J0121")
                    Dim J0122 As Decimal = readerJ0501("tb1_J0122")
                    Dim J0123 As Decimal = readerJ0501("tb1_J0123")
                    Dim J0124 As Decimal = readerJ0501("tb1_J0124")
                    Dim J0125 As Decimal = readerJ0501("tb1_J0125")

                    Dim J0171 As Decimal = readerJ0501("tb1_J0171")
                    Dim J0172 As Decimal = readerJ0501("tb1_J0172")
                    Dim J0174 As Decimal = readerJ0501("tb1_J0174")
                    Dim J0175 As Decimal = readerJ0501("tb1_J0175")

                    Dim J0181 As Decimal = readerJ0501("tb1_J0181")
                    Dim J0182 As Decimal = readerJ0501("tb1_J0182")
                    Dim J0184 As Decimal = readerJ0501("tb1_J0184")
                    Dim J0185 As Decimal = readerJ0501("tb1_J0185")

                    Dim J0191 As Decimal = readerJ0501("tb1_J0191")
                    Dim J0192 As Decimal = readerJ0501("tb1_J0192")
                    Dim J0194 As Decimal = readerJ0501("tb1_J0194")
                    Dim J0195 As Decimal = readerJ0501("tb1_J0195")

                    Dim J0201 As Decimal = readerJ0501("tb1_J0201")
                    Dim J0202 As Decimal = readerJ0501("tb1_J0202")
                    Dim J0204 As Decimal = readerJ0501("tb1_J0204")
                    Dim J0205 As Decimal = readerJ0501("tb1_J0205")

                    ' Derived balances that are also written back. Example: J0091 = 100, J0092 =
                    ' 30, J0096 = 10 gives J0093 = 60. Computing them here, before the UPDATE is
                    ' built, lets J0053, J0063, J0153 and J0163 use these fresh values rather than
                    ' whatever the row held before.
                    Dim J0093 As Decimal = J0091 - J0092 - J0096
                    Dim J0103 As Decimal = J0101 - J0102 - J0106
                    ' The 19x and 20x groups subtract four terms, unlike the three-term 09x/10x
                    ' groups. Example: 200 − 50 − 20 − 10 = 120.
                    Dim J0193 As Decimal = J0191 - J0192 - J0194 - J0195
                    Dim J0203 As Decimal = J0201 - J0202 - J0204 - J0205

                    '****更新*****************************************************************************

                    '更新SQL（JISY061）
                    Dim strSQL_J0501_up As String
                    ' Builds one UPDATE for the current row. Each Decimal is turned into text by
                    ' VB's default conversion and appended as a literal.
                    strSQL_J0501_up = "UPDATE JISY061 SET "
                    strSQL_J0501_up = strSQL_J0501_up + " J0011 =  " & J0011
                    strSQL_J0501_up = strSQL_J0501_up + ",J0013 =  " & J0013
                    strSQL_J0501_up = strSQL_J0501_up + ",J0016 =  " & J0016
                    strSQL_J0501_up = strSQL_J0501_up + ",J0021 =  " & J0021
                    strSQL_J0501_up = strSQL_J0501_up + ",J0023 =  " & J0023
                    strSQL_J0501_up = strSQL_J0501_up + ",J0026 =  " & J0026

                    ' Arithmetic binds tighter than & in VB, so the subtraction runs before the
                    ' text is joined. Example: J0011 = 120 and J0091 = 20 append ",J0051 =  100".
                    ' The rebuilt J0011 feeds this difference, not the stored column.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0051 =  " & J0011 - J0091
                    strSQL_J0501_up = strSQL_J0501_up + ",J0052 =  " & J0012 - J0092

                    ' Uses the J0093 computed above. Example: J0013 = 900 and J0093 = 60 store
                    ' J0053 = 840.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0053 =  " & J0013 - J0093

                    strSQL_J0501_up = strSQL_J0501_up + ",J0056 =  " & J0016 - J0096

                    ' J0061..J0066 follow the same pattern for the 02x totals against the 10x
                    ' values: rebuilt J0021/J0023/J0026 or stored J0022, minus
                    ' J0101/J0102/J0103/J0106.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0061 =  " & J0021 - J0101
                    strSQL_J0501_up = strSQL_J0501_up + ",J0062 =  " & J0022 - J0102
                    strSQL_J0501_up = strSQL_J0501_up + ",J0063 =  " & J0023 - J0103

                    strSQL_J0501_up = strSQL_J0501_up + ",J0066 =  " & J0026 - J0106

                    ' J0073 and J0083 are worked out inline from stored columns only and are not
                    ' reused elsewhere in this statement.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0073 =  " & J0071 - J0072 - J0076

                    strSQL_J0501_up = strSQL_J0501_up + ",J0083 =  " & J0081 - J0082 - J0086

                    strSQL_J0501_up = strSQL_J0501_up + ",J0093 =  " & J0093
                    strSQL_J0501_up = strSQL_J0501_up + ",J0103 =  " & J0103

                    ' J0151..J0155 are each 11x column minus the matching 19x column. J0153 uses
                    ' the J0193 derived above, not the stored one.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0151 =  " & J0111 - J0191
                    strSQL_J0501_up = strSQL_J0501_up + ",J0152 =  " & J0112 - J0192
                    strSQL_J0501_up = strSQL_J0501_up + ",J0153 =  " & J0113 - J0193
                    strSQL_J0501_up = strSQL_J0501_up + ",J0154 =  " & J0114 - J0194
                    strSQL_J0501_up = strSQL_J0501_up + ",J0155 =  " & J0115 - J0195
                    ' J0161..J0165 repeat the same pairing for the 12x columns against the 20x
                    ' columns, with J0163 using the derived J0203.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0161 =  " & J0121 - J0201
                    strSQL_J0501_up = strSQL_J0501_up + ",J0162 =  " & J0122 - J0202
                    strSQL_J0501_up = strSQL_J0501_up + ",J0163 =  " & J0123 - J0203
                    strSQL_J0501_up = strSQL_J0501_up + ",J0164 =  " & J0124 - J0204
                    strSQL_J0501_up = strSQL_J0501_up + ",J0165 =  " & J0125 - J0205

                    ' J0173 and J0183 are four-term balances from stored columns, parallel to
                    ' J0193/J0203, but computed inline.
                    strSQL_J0501_up = strSQL_J0501_up + ",J0173 =  " & J0171 - J0172 - J0174 - J0175

                    strSQL_J0501_up = strSQL_J0501_up + ",J0183 =  " & J0181 - J0182 - J0184 - J0185

                    strSQL_J0501_up = strSQL_J0501_up + ",J0193 =  " & J0193
                    strSQL_J0501_up = strSQL_J0501_up + ",J0203 =  " & J0203
                    ' PKSEQ limits the UPDATE to the single row just read, so each iteration
                    ' touches exactly one JISY061 record.
                    strSQL_J0501_up = strSQL_J0501_up + " where PKSEQ = " & readerJ0501("tb1_PKSEQ") & ";"

                    ' Runs once per row while the reader is still iterating. If a later row fails,
                    ' nothing in this method undoes the updates already issued for earlier rows.
                    _database.ExecuteSql(strSQL_J0501_up)

                    '****J0501*****************************************************************************

                End While

            End If

            ' Reached only after every selected row has been updated, or right away when no row
            ' matched. Since the Catch always rethrows, callers get either True or an exception.
            J0501H更 = True

        Catch ex As Exception
            ' Rethrows with the method name prefixed to the message and keeps the original
            ' exception as InnerException, so callers can see which update step failed.
            Throw New Exception("J0501H更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, and releases the reader whenever ExecuteSql2
            ' had returned one.
            If readerJ0501 IsNot Nothing Then
                readerJ0501.Dispose()
            End If
        End Try

    End Function

End Class
