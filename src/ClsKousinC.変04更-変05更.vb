' Recomputes derived columns of the 様式4 and 様式5 tables for the current FiscalYear and
' PrefectureNumber and writes them back one row at a time. Each method selects its target rows and
' walks them with an open OdbcDataReader. For each row it derives new values from that row's own
' columns plus one value that Refer2 looks up in another table (様式3 or 様式32). It then sends a
' separate UPDATE keyed by PKSEQ through _database.ExecuteSql. Both methods also copy the 変更 value
' of 算定省令 for the same year, prefecture and insurer into 省令8条, and both rely on the class's
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper.
Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinC


    ''' <summary>
    ''' Returns True once every selected row has been updated, so the caller never sees False. Any
    ''' failure is rethrown wrapped with the method name, including a NULL in a column that is read
    ''' into a Decimal. gikbn1 chooses the scope: 0 updates only the row for InsurerNumber, 1
    ''' updates every insurer whose 保険者マスタ row has SEL = 1, and any other value matches nothing and
    ''' still returns True.
    ''' </summary>
    Public Function 変04更(ByVal gikbn1 As Integer) As Boolean

        Dim myReader As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim str2 As String
        str2 = "select "
        str2 = str2 & " tb1.PKSEQ as tb1_PKSEQ"
        str2 = str2 & ",tb1.年度 as tb1_年度"
        str2 = str2 & ",tb1.都道府県番号 as tb1_都道府県番号"
        str2 = str2 & ",tb1.保険者番号 as tb1_保険者番号"
        str2 = str2 & ",tb1.A1011 as tb1_A1011"
        str2 = str2 & ",tb1.A1012 as tb1_A1012"
        str2 = str2 & ",tb1.A1013 as tb1_A1013"
        str2 = str2 & ",tb1.A1014 as tb1_A1014"
        str2 = str2 & ",tb1.A1021 as tb1_A1021"
        str2 = str2 & ",tb1.A1022 as tb1_A1022"
        str2 = str2 & ",tb1.A1023 as tb1_A1023"
        str2 = str2 & ",tb1.A1024 as tb1_A1024"
        str2 = str2 & ",tb1.A1031 as tb1_A1031"
        str2 = str2 & ",tb1.A1032 as tb1_A1032"
        str2 = str2 & ",tb1.A1033 as tb1_A1033"
        str2 = str2 & ",tb1.A1034 as tb1_A1034"
        str2 = str2 & ",tb1.A1041 as tb1_A1041"
        str2 = str2 & ",tb1.A1042 as tb1_A1042"
        str2 = str2 & ",tb1.A1043 as tb1_A1043"
        str2 = str2 & ",tb1.A1044 as tb1_A1044"
        str2 = str2 & ",tb1.A1101 as tb1_A1101"
        str2 = str2 & ",tb1.A1102 as tb1_A1102"
        str2 = str2 & ",tb1.A1103 as tb1_A1103"
        str2 = str2 & ",tb1.A1104 as tb1_A1104"
        str2 = str2 & ",tb1.A1051 as tb1_A1051"
        str2 = str2 & ",tb1.A1052 as tb1_A1052"
        str2 = str2 & ",tb1.A1053 as tb1_A1053"
        str2 = str2 & ",tb1.A1054 as tb1_A1054"
        str2 = str2 & ",tb1.A1061 as tb1_A1061"
        str2 = str2 & ",tb1.A1062 as tb1_A1062"
        str2 = str2 & ",tb1.A1063 as tb1_A1063"
        str2 = str2 & ",tb1.A1064 as tb1_A1064"
        str2 = str2 & ",tb1.A1071 as tb1_A1071"
        str2 = str2 & ",tb1.A1072 as tb1_A1072"
        str2 = str2 & ",tb1.A1073 as tb1_A1073"
        str2 = str2 & ",tb1.A1074 as tb1_A1074"
        str2 = str2 & ",tb1.A1081 as tb1_A1081"
        str2 = str2 & ",tb1.A1082 as tb1_A1082"
        str2 = str2 & ",tb1.A1083 as tb1_A1083"
        str2 = str2 & ",tb1.A1084 as tb1_A1084"
        str2 = str2 & ",tb1.A1092 as tb1_A1092"
        str2 = str2 & ",tb1.A1094 as tb1_A1094"
        str2 = str2 & ",tb1.A1132 as tb1_A1132"
        str2 = str2 & ",tb1.A1134A as tb1_A1134A"
        str2 = str2 & ",tb1.A1142 as tb1_A1142"
        str2 = str2 & ",tb1.A1144 as tb1_A1144"
        str2 = str2 & ",tb1.A1152 as tb1_A1152"
        str2 = str2 & ",tb1.A1154 as tb1_A1154"
        str2 = str2 & ",tb1.A1164 as tb1_A1164"
        str2 = str2 & ",tb1.A1172 as tb1_A1172"
        str2 = str2 & ",tb1.A1174 as tb1_A1174"
        str2 = str2 & ",tb1.A1182 as tb1_A1182"
        str2 = str2 & ",tb1.A1184 as tb1_A1184"
        str2 = str2 & ",tb1.A1194 as tb1_A1194"
        str2 = str2 & ",tb1.A1201 as tb1_A1201"
        str2 = str2 & ",tb1.A1202 as tb1_A1202"
        str2 = str2 & ",tb1.A1203 as tb1_A1203"
        str2 = str2 & ",tb1.省令8条 as tb1_省令8条"
        str2 = str2 & " from 様式4 as tb1"
        str2 = str2 & "  where tb1.年度 =  '" & FiscalYear & "' "
        str2 = str2 & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & " "
        ' The gikbn1 test goes into the SQL as a literal comparison, such as "1 = 0", so at most
        ' one of the two OR branches can be true. The subquery matches SEL through TCD/HCD against
        ' the row's own prefecture and insurer numbers.
        str2 = str2 & " and " & " ((" & " " & gikbn1.ToString & " = 0 " & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString & ")" & " or " & " (" & " " & gikbn1.ToString & "= 1 " & " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号)" & " = 1))" & " "


        Try

            ' The reader stays open while the loop runs more statements on _database. Each UPDATE
            ' is sent as its own statement, and no transaction is opened here, so rows updated
            ' before a failure keep their new values as far as this method is concerned.
            myReader = _database.ExecuteSql2(str2)

            If myReader.HasRows Then
                While (myReader.Read())
                    Dim w年度 As Date = myReader("tb1_年度")
                    Dim 都道府県番号 As Decimal = myReader("tb1_都道府県番号")
                    Dim 保険者番号 As Decimal = myReader("tb1_保険者番号")
                    Dim A1022 As Decimal = myReader("tb1_A1022")
                    Dim A1024 As Decimal = myReader("tb1_A1024")
                    Dim A1032 As Decimal = myReader("tb1_A1032")
                    Dim A1034 As Decimal = myReader("tb1_A1034")
                    Dim A1042 As Decimal = myReader("tb1_A1042")
                    Dim A1044 As Decimal = myReader("tb1_A1044")
                    Dim A1102 As Decimal = myReader("tb1_A1102")
                    Dim A1104 As Decimal = myReader("tb1_A1104")
                    Dim A1052 As Decimal = myReader("tb1_A1052")
                    Dim A1054 As Decimal = myReader("tb1_A1054")
                    Dim A1062 As Decimal = myReader("tb1_A1062")
                    Dim A1064 As Decimal = myReader("tb1_A1064")
                    Dim A1072 As Decimal = myReader("tb1_A1072")
                    Dim A1074 As Decimal = myReader("tb1_A1074")
                    Dim A1082 As Decimal = myReader("tb1_A1082")
                    Dim A1084 As Decimal = myReader("tb1_A1084")
                    ' A1132 is rounded to two places before use, so the product A1144 * A1132 in
                    ' the A1172 calculation uses the rounded rate.
                    Dim A1132 As Decimal = _commonHelper.Round(myReader("tb1_A1132"), 2, enmRoundType.ROUND_OFF)
                    ' A1134A may hold non-numeric content, in which case Cn_DigitFormat is used
                    ' instead, and that value is also written back to A1134A by the UPDATE.
                    ' Numeric content is parsed and rounded to 15 places.
                    Dim A1134A As Decimal = If(IsNumeric(myReader("tb1_A1134A")), _commonHelper.Round(Decimal.Parse(myReader("tb1_A1134A")), 15, enmRoundType.ROUND_OFF), Cn_DigitFormat)
                    Dim A1142 As Decimal = myReader("tb1_A1142")
                    Dim A1144 As Decimal = myReader("tb1_A1144")
                    Dim A1152 As Decimal = myReader("tb1_A1152")
                    Dim A1154 As Decimal = myReader("tb1_A1154")
                    Dim A1201 As Decimal = myReader("tb1_A1201")

                    ' Refer2 fetches A048 from the 様式3 row with the same year, prefecture and
                    ' insurer. The result divides the A1202 figure, which is guarded against zero
                    ' below.
                    Dim A048_同一建物扣除後延床面積 = Refer2("様式3", "A048",
                              "年度 = '" & w年度 & "' " & "And 都道府県番号 = " & 都道府県番号 & " " & "And 保険者番号 = " & 保険者番号, "")
                    ' Sum of the *2 columns with A1042 and A1082 subtracted, stored as A1092 and
                    ' reused for A1194 and A1202. Example: A1022=10, A1032=5, A1042=2, A1102=1,
                    ' A1052=A1062=A1072=0, A1082=3 gives 11.
                    Dim 高齢者人数_小数点以下第一位以下 = A1022 + A1032 - A1042 + A1102 + A1052 + A1062 + A1072 - A1082
                    ' Same pattern over the *4 columns, stored as A1094. It feeds A1174 and is
                    ' subtracted from A1092 for A1202.
                    Dim 第一号被保険者数_１号被_小数点以下第一位以下 = A1024 + A1034 - A1044 + A1104 + A1054 + A1064 + A1074 - A1084
                    ' Ratio A1154 / A1152 rounded to three places, or 0 when A1152 is 0. For
                    ' example, 7 / 3 gives 2.333. Stored as A1164 and multiplied into A1184.
                    Dim 第一号被保険者数_１号被_小数点以下第一位以下1 = If(A1152 = 0, 0, _commonHelper.Round(A1154 / A1152, 3, enmRoundType.ROUND_OFF))
                    ' Whole count stored as A1172. It takes 630000 × A1142, subtracts A1144 ×
                    ' A1132 rounded down to an integer, divides by A1134A and by 1000, then rounds
                    ' down. Example: A1142=2, A1144=100, A1132=1.5, A1134A=0.5 gives (1,260,000 −
                    ' 150) / 0.5 / 1000 = 2519.7, stored as 2519. A1134A = 0 yields 0 instead of
                    ' dividing.
                    Dim H31年度上半期の介護報酬の改定率0 = If(A1134A = 0, 0,
                                     _commonHelper.Round(((630000 * A1142) - _commonHelper.Round(A1144 * A1132, 0, enmRoundType.ROUND_DOWN)) / A1134A / 1000, 0, enmRoundType.ROUND_DOWN))
                    ' What remains of A1152 after the A1172 count; with A1152=3000 and the example
                    ' above this is 481. Stored as A1182 and used for both A1184 and A1194.
                    Dim 最終日在籍者数_要介護度区分別の0 = A1152 - H31年度上半期の介護報酬の改定率0
                    ' A1182 times the A1164 ratio, rounded to a whole number. For example, 481 ×
                    ' 2.333 = 1122.173 gives 1122. Stored as A1184.
                    Dim 最終日在籍者の加重平均要介護度0 = _commonHelper.Round(最終日在籍者数_要介護度区分別の0 * 第一号被保険者数_１号被_小数点以下第一位以下1, 0, enmRoundType.ROUND_OFF)
                    ' A1094 minus A1184, stored as A1174. A1194 later subtracts this value from
                    ' A1092, so A1184 has to be computed first.
                    Dim 要支援者の加重平均要介護度_４月の加重0 = 第一号被保険者数_１号被_小数点以下第一位以下 - 最終日在籍者の加重平均要介護度0
                    ' The difference A1092 − A1094, scaled by 1000 per unit of A048 and rounded to
                    ' a whole number, or 0 when A048 is 0. For example, (11 − 4) × 1000 / 350
                    ' gives 20. Stored as A1202 and divided by A1201 below.
                    Dim 第一号被保険者の加重平均要介護度_小数0 = If(A048_同一建物扣除後延床面積 = 0, 0,
                                    _commonHelper.Round((高齢者人数_小数点以下第一位以下 - 第一号被保険者数_１号被_小数点以下第一位以下) * 1000 / A048_同一建物扣除後延床面積, 0, enmRoundType.ROUND_OFF))

                    ' str2 is reused for the UPDATE because the reader already holds the SELECT
                    ' results. 省令8条 receives the 変更 value from 算定省令 for the same NENDO/TCD/HCD,
                    ' with single quotes doubled so the text stays inside its SQL literal.
                    str2 = "UPDATE 様式4 SET "
                    str2 = str2 & " A1092 =  " & 高齢者人数_小数点以下第一位以下
                    str2 = str2 & ",A1094 =  " & 第一号被保険者数_１号被_小数点以下第一位以下
                    str2 = str2 & ",A1134A = " & A1134A
                    str2 = str2 & ",A1164 =  " & 第一号被保険者数_１号被_小数点以下第一位以下1
                    str2 = str2 & ",A1172 =  " & H31年度上半期の介護報酬の改定率0
                    str2 = str2 & ",A1174 =  " & 要支援者の加重平均要介護度_４月の加重0
                    str2 = str2 & ",A1182 =  " & 最終日在籍者数_要介護度区分別の0
                    str2 = str2 & ",A1184 =  " & 最終日在籍者の加重平均要介護度0
                    ' A1194 is forced to 0 when either the rate A1132 or the divisor A1134A is 0.
                    ' Otherwise it is A1092 − A1174 − A1182.
                    If A1132 = 0 Or A1134A = 0 Then
                        str2 = str2 & ",A1194 =  " & 0
                    Else
                        str2 = str2 & ",A1194 =  " & 高齢者人数_小数点以下第一位以下 - 要支援者の加重平均要介護度_４月の加重0 - 最終日在籍者数_要介護度区分別の0
                    End If

                    str2 = str2 & ",A1202 =  " & 第一号被保険者の加重平均要介護度_小数0
                    ' Rounded down to two places, or 0 when A1201 is 0. For example, 20 / 3 gives
                    ' 6.66.
                    str2 = str2 & ",A1203 =  " & If(0 = A1201, 0, _commonHelper.Round(第一号被保険者の加重平均要介護度_小数0 / A1201, 2, enmRoundType.ROUND_DOWN)) '(その他（要支援者）分　算定額（円）/（利用者人数（認知症自立度Ⅱ以上の8割））)
                    '制度改正　令和2年10月～　_算定要件　「8条」 1	「要支援」及び「要介護」の利用者（昭和37年４月１日から昭和38年４月１日までの間に生まれた被保険者）の数 	被保険者がその事業所を利用した日数（月途中での要支援度区分等の変更があった場合においては、当該事業所の利用日数が最も多い要支援度区分等を記録することとして差し支えない） 
                    str2 = str2 & ",省令8条 =  '" & (Refer("算定省令", "変更",
                                   "NENDO = '" & w年度 & "' " & "And TCD = " & 都道府県番号 & " " & "And HCD = " & 保険者番号, "") & "").Replace("'", "''") & "'"
                    ' PKSEQ from the current reader row ties each UPDATE to the row being read.
                    str2 += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(str2)

                End While
            End If

            ret = True

            Return ret
        Catch ex As Exception
            ' The caught exception is kept as InnerException, and its message is prefixed with the
            ' method name.
            Throw New Exception("変04更 " & ex.Message, ex)
        Finally
            ' Disposing here closes the reader whether the loop finished or threw.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 変04更 but for 様式5, with the same gikbn1 scope rules and return behaviour. The
    ''' differences are the 170000 factor, A1134 rounded to 12 places with no IsNumeric fallback,
    ''' the A067 lookup in 様式32, and fewer derived columns.
    ''' </summary>
    Public Function 変05更(ByVal gikbn1 As Integer) As Boolean

        Dim myReader As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim str2 As String
        str2 = "select "
        str2 = str2 & " tb1.PKSEQ as tb1_PKSEQ"
        str2 = str2 & ",tb1.年度 as tb1_年度"
        str2 = str2 & ",tb1.都道府県番号 as tb1_都道府県番号"
        str2 = str2 & ",tb1.保険者番号 as tb1_保険者番号"
        str2 = str2 & ",tb1.A1011 as tb1_A1011"
        str2 = str2 & ",tb1.A1012 as tb1_A1012"
        str2 = str2 & ",tb1.A1013 as tb1_A1013"
        str2 = str2 & ",tb1.A1014 as tb1_A1014"
        str2 = str2 & ",tb1.A1021 as tb1_A1021"
        str2 = str2 & ",tb1.A1022 as tb1_A1022"
        str2 = str2 & ",tb1.A1031 as tb1_A1031"
        str2 = str2 & ",tb1.A1032 as tb1_A1032"
        str2 = str2 & ",tb1.A1041 as tb1_A1041"
        str2 = str2 & ",tb1.A1042 as tb1_A1042"
        str2 = str2 & ",tb1.A1101 as tb1_A1101"
        str2 = str2 & ",tb1.A1102 as tb1_A1102"
        str2 = str2 & ",tb1.A1051 as tb1_A1051"
        str2 = str2 & ",tb1.A1052 as tb1_A1052"
        str2 = str2 & ",tb1.A1061 as tb1_A1061"
        str2 = str2 & ",tb1.A1062 as tb1_A1062"
        str2 = str2 & ",tb1.A1071 as tb1_A1071"
        str2 = str2 & ",tb1.A1072 as tb1_A1072"
        str2 = str2 & ",tb1.A1081 as tb1_A1081"
        str2 = str2 & ",tb1.A1082 as tb1_A1082"
        str2 = str2 & ",tb1.A1092 as tb1_A1092"
        str2 = str2 & ",tb1.A1132 as tb1_A1132"
        str2 = str2 & ",tb1.A1134 as tb1_A1134"
        str2 = str2 & ",tb1.A1142 as tb1_A1142"
        str2 = str2 & ",tb1.A1144 as tb1_A1144"
        str2 = str2 & ",tb1.A1152 as tb1_A1152"
        str2 = str2 & ",tb1.A1162 as tb1_A1162"
        str2 = str2 & ",tb1.A1172 as tb1_A1172"
        str2 = str2 & ",tb1.A1182 as tb1_A1182"
        str2 = str2 & ",tb1.A1191 as tb1_A1191"
        str2 = str2 & ",tb1.A1192 as tb1_A1192"
        str2 = str2 & ",tb1.A1193 as tb1_A1193"
        str2 = str2 & ",tb1.省令8条 as tb1_省令8条"
        str2 = str2 & " from 様式5 as tb1"
        str2 = str2 & "  where tb1.年度 =  '" & FiscalYear & "' "
        str2 = str2 & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & " "
        str2 = str2 & " and " & " ((" & " " & gikbn1.ToString & " = 0 " & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString & ")" & " or " & " (" & " " & gikbn1.ToString & "= 1 " & " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号)" & " = 1))" & " "


        Try

            myReader = _database.ExecuteSql2(str2)

            If myReader.HasRows Then
                While (myReader.Read())
                    Dim w年度 As Date = myReader("tb1_年度")
                    Dim 都道府県番号 As Decimal = myReader("tb1_都道府県番号")
                    Dim 保険者番号 As Decimal = myReader("tb1_保険者番号")
                    Dim A1022 As Decimal = myReader("tb1_A1022")
                    Dim A1032 As Decimal = myReader("tb1_A1032")
                    Dim A1042 As Decimal = myReader("tb1_A1042")
                    Dim A1102 As Decimal = myReader("tb1_A1102")
                    Dim A1052 As Decimal = myReader("tb1_A1052")
                    Dim A1062 As Decimal = myReader("tb1_A1062")
                    Dim A1072 As Decimal = myReader("tb1_A1072")
                    Dim A1082 As Decimal = myReader("tb1_A1082")
                    Dim A1132 As Decimal = _commonHelper.Round(myReader("tb1_A1132"), 2, enmRoundType.ROUND_OFF)
                    ' Unlike A1134A in 変04更, A1134 is rounded directly and has no IsNumeric
                    ' fallback.
                    Dim A1134 As Decimal = _commonHelper.Round(myReader("tb1_A1134"), 12, enmRoundType.ROUND_OFF)
                    Dim A1142 As Decimal = myReader("tb1_A1142")
                    Dim A1144 As Decimal = myReader("tb1_A1144")
                    Dim A1152 As Decimal = myReader("tb1_A1152")
                    Dim A1191 As Decimal = myReader("tb1_A1191")

                    ' A067 comes from the 様式32 row with the same year, prefecture and insurer, and
                    ' it divides the A1192 figure.
                    Dim A067_同一建物扣除後延床面積 As Decimal = Refer2("様式32", "A067",
                               "年度 = '" & w年度 & "' " & "And 都道府県番号 = " & 都道府県番号 & " " & "And 保険者番号 = " & 保険者番号, "")

                    ' Same *2 sum as in 変04更, stored as A1092 and used for both A1182 and A1192.
                    Dim 要介護度４及び５の利用者数_1からわり引く_小数点以下第一位以下 = A1022 + A1032 - A1042 + A1102 + A1052 + A1062 + A1072 - A1082
                    ' Stored as A1162. It takes 170000 × A1142, subtracts A1144 × A1132 rounded
                    ' down, divides by A1134 and by 1000, then rounds down, or gives 0 when A1134
                    ' is 0. Example: A1142=3, A1144=200, A1132=1.25, A1134=0.4 gives (510,000 −
                    ' 250) / 0.4 / 1000 = 1274.375, stored as 1274.
                    Dim 要介護度4及び5の利用者数_1からわり引く_10月以降の算定月数の合計 = If(A1134 = 0, 0, _commonHelper.Round(((170000 * A1142) - _commonHelper.Round(A1144 * A1132, 0, enmRoundType.ROUND_DOWN)) / A1134 / 1000, 0, enmRoundType.ROUND_DOWN))
                    ' A1152 minus A1162, stored as A1172. For example, 1500 − 1274 gives 226.
                    Dim H31年度上半期の介護報酬の改定率_要介護 = A1152 - 要介護度4及び5の利用者数_1からわり引く_10月以降の算定月数の合計
                    ' A1092 per 1000 units of A067, rounded to a whole number, or 0 when A067 is
                    ' 0. Unlike 変04更, nothing is subtracted from A1092 first. Stored as A1192.
                    Dim 同一建物居住者人数及び算定月数小数点以下第0 = _commonHelper.Round(If(A067_同一建物扣除後延床面積 = 0, 0, 要介護度４及び５の利用者数_1からわり引く_小数点以下第一位以下 * 1000 / A067_同一建物扣除後延床面積), 0, enmRoundType.ROUND_OFF)

                    str2 = "UPDATE 様式5 SET "
                    str2 = str2 & " A1092 =  " & 要介護度４及び５の利用者数_1からわり引く_小数点以下第一位以下
                    str2 = str2 & ",A1162 =  " & 要介護度4及び5の利用者数_1からわり引く_10月以降の算定月数の合計
                    str2 = str2 & ",A1172 =  " & H31年度上半期の介護報酬の改定率_要介護
                    ' A1182 is 0 when A1132 or A1134 is 0, and otherwise A1092 − A1172.
                    If A1132 = 0 Or A1134 = 0 Then
                        str2 = str2 & ",A1182 =  " & 0
                    Else
                        str2 = str2 & ",A1182 =  " & 要介護度４及び５の利用者数_1からわり引く_小数点以下第一位以下 - H31年度上半期の介護報酬の改定率_要介護
                    End If

                    str2 = str2 & ",A1192 =  " & 同一建物居住者人数及び算定月数小数点以下第0
                    ' A1192 / A1191 rounded down to two places, or 0 when A1191 is 0.
                    str2 = str2 & ",A1193 =  " & If(A1191 = 0, 0, _commonHelper.Round(同一建物居住者人数及び算定月数小数点以下第0 / A1191, 2, enmRoundType.ROUND_DOWN)) '(その他（要介護度４及び５）分　算定額（円）/（利用者人数（認知症自立度Ⅲ以上の6割））)
                    '制度改正　令和2年10月～　_算定要件　「8条」 1	「要支援」及び「要介護」の利用者（昭和37年４月１日から昭和38年４月１日までの間に生まれた被保険者）の数 	被保険者がその事業所を利用した日数（月途中での要支援度区分等の変更があった場合においては、当該事業所の利用日数が最も多い要支援度区分等を記録することとして差し支えない） 
                    str2 = str2 & ",省令8条 =  '" & (Refer("算定省令", "変更",
                                "NENDO = '" & w年度 & "' " & "And TCD = " & 都道府県番号 & " " & "And HCD = " & 保険者番号, "") & "").Replace("'", "''") & "'"

                    ' Each UPDATE targets the current reader row by PKSEQ.
                    str2 += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(str2)

                End While
            End If

            ' Reached only after every selected row has been processed, so True means all UPDATE
            ' statements ran.
            ret = True

            Return ret
        Catch ex As Exception
            Throw New Exception("変05更 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

    End Function

End Class
