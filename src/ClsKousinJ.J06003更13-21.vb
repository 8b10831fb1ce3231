' Two ODBC update steps share the same filter: fiscal year, prefecture, insurer and the gikbn1
' switch. J06003更21 empties the JISY07WK work table and refills it with one row per qualifying
' JISY08F21D detail row. J06003更13 joins JISY07WK back to JISY07001 and copies each work row's
' values into the JISY07001 columns whose two-digit suffix equals the work row's DIV. Because 更13
' only reads what sits in JISY07WK, it sees fresh data only after 更21 has run. Both methods send
' one SQL statement per reader row while the reader stays open, and they report failure by
' throwing rather than returning False.
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

#Region "J06003更新13処理"

    '------------------------------------------------------------------------
    '　機能：高齢者計更新処理
    '
    '
    '　戻値：True:成功、False:失敗
    '
    '　機能：高齢者計-確認表作成入力 更新処理（J結果作成)
    '
    '　戻値：True:成功、False:失敗
    '------------------------------------------------------------------------
    Public Function J06003更13(gikbn1 As Integer) As Boolean
        Dim cn As String  'Sql文
        Dim findData1 As OdbcDataReader = Nothing

        ' R becomes True only after every row is processed; a failure throws instead, so the
        ' caller gets True or an exception.
        Dim R As Boolean
        R = False

        '被保険者数(J0001～J0004),給付割合、給付率
        cn = "select "
        ' Of the tb1 columns selected, the loop reads only tb1_PKSEQ; the J1xxxx blocks list
        ' suffixes 01 to 15, the same range the update writes.
        cn = cn & " tb1.PKSEQ as tb1_PKSEQ"
        cn = cn & ",tb1.NENDO as tb1_NENDO"
        cn = cn & ",tb1.TUKI as tb1_TUKI"
        cn = cn & ",tb1.TCD as tb1_TCD"
        cn = cn & ",tb1.HCD as tb1_HCD"
        cn = cn & ",tb1.DIV as tb1_DIV"

        cn = cn & ",tb1.CHKKEY as tb1_CHKKEY"

        cn = cn & ",tb1.J100101 as tb1_J100101"
        cn = cn & ",tb1.J100102 as tb1_J100102"
        cn = cn & ",tb1.J100103 as tb1_J100103"
        cn = cn & ",tb1.J100104 as tb1_J100104"
        cn = cn & ",tb1.J100105 as tb1_J100105"
        cn = cn & ",tb1.J100106 as tb1_J100106"
        cn = cn & ",tb1.J100107 as tb1_J100107"
        cn = cn & ",tb1.J100108 as tb1_J100108"
        cn = cn & ",tb1.J100109 as tb1_J100109"
        cn = cn & ",tb1.J100110 as tb1_J100110"
        cn = cn & ",tb1.J100111 as tb1_J100111"
        cn = cn & ",tb1.J100112 as tb1_J100112"
        cn = cn & ",tb1.J100113 as tb1_J100113"
        cn = cn & ",tb1.J100114 as tb1_J100114"
        cn = cn & ",tb1.J100115 as tb1_J100115"

        cn = cn & ",tb1.J100201 as tb1_J100201"
        cn = cn & ",tb1.J100202 as tb1_J100202"
        cn = cn & ",tb1.J100203 as tb1_J100203"
        cn = cn & ",tb1.J100204 as tb1_J100204"
        cn = cn & ",tb1.J100205 as tb1_J100205"
        cn = cn & ",tb1.J100206 as tb1_J100206"
        cn = cn & ",tb1.J100207 as tb1_J100207"
        cn = cn & ",tb1.J100208 as tb1_J100208"
        cn = cn & ",tb1.J100209 as tb1_J100209"
        cn = cn & ",tb1.J100210 as tb1_J100210"
        cn = cn & ",tb1.J100211 as tb1_J100211"
        cn = cn & ",tb1.J100212 as tb1_J100212"
        cn = cn & ",tb1.J100213 as tb1_J100213"
        cn = cn & ",tb1.J100214 as tb1_J100214"
        cn = cn & ",tb1.J100215 as tb1_J100215"

        cn = cn & ",tb1.J100301 as tb1_J100301"
        cn = cn & ",tb1.J100302 as tb1_J100302"
        cn = cn & ",tb1.J100303 as tb1_J100303"
        cn = cn & ",tb1.J100304 as tb1_J100304"
        cn = cn & ",tb1.J100305 as tb1_J100305"
        cn = cn & ",tb1.J100306 as tb1_J100306"
        cn = cn & ",tb1.J100307 as tb1_J100307"
        cn = cn & ",tb1.J100308 as tb1_J100308"
        cn = cn & ",tb1.J100309 as tb1_J100309"
        cn = cn & ",tb1.J100310 as tb1_J100310"
        cn = cn & ",tb1.J100311 as tb1_J100311"
        cn = cn & ",tb1.J100312 as tb1_J100312"
        cn = cn & ",tb1.J100313 as tb1_J100313"
        cn = cn & ",tb1.J100314 as tb1_J100314"
        cn = cn & ",tb1.J100315 as tb1_J100315"

        cn = cn & ",tb1.J100401 as tb1_J100401"
        cn = cn & ",tb1.J100402 as tb1_J100402"
        cn = cn & ",tb1.J100403 as tb1_J100403"
        cn = cn & ",tb1.J100404 as tb1_J100404"
        cn = cn & ",tb1.J100405 as tb1_J100405"
        cn = cn & ",tb1.J100406 as tb1_J100406"
        cn = cn & ",tb1.J100407 as tb1_J100407"
        cn = cn & ",tb1.J100408 as tb1_J100408"
        cn = cn & ",tb1.J100409 as tb1_J100409"
        cn = cn & ",tb1.J100410 as tb1_J100410"
        cn = cn & ",tb1.J100411 as tb1_J100411"
        cn = cn & ",tb1.J100412 as tb1_J100412"
        cn = cn & ",tb1.J100413 as tb1_J100413"
        cn = cn & ",tb1.J100414 as tb1_J100414"
        cn = cn & ",tb1.J100415 as tb1_J100415"

        cn = cn & ",tb1.J104001 as tb1_J104001"
        cn = cn & ",tb1.J104002 as tb1_J104002"
        cn = cn & ",tb1.J104003 as tb1_J104003"
        cn = cn & ",tb1.J104004 as tb1_J104004"
        cn = cn & ",tb1.J104005 as tb1_J104005"
        cn = cn & ",tb1.J104006 as tb1_J104006"
        cn = cn & ",tb1.J104007 as tb1_J104007"
        cn = cn & ",tb1.J104008 as tb1_J104008"
        cn = cn & ",tb1.J104009 as tb1_J104009"
        cn = cn & ",tb1.J104010 as tb1_J104010"
        cn = cn & ",tb1.J104011 as tb1_J104011"
        cn = cn & ",tb1.J104012 as tb1_J104012"
        cn = cn & ",tb1.J104013 as tb1_J104013"
        cn = cn & ",tb1.J104014 as tb1_J104014"
        cn = cn & ",tb1.J104015 as tb1_J104015"

        cn = cn & ",tb1.J104101 as tb1_J104101"
        cn = cn & ",tb1.J104102 as tb1_J104102"
        cn = cn & ",tb1.J104103 as tb1_J104103"
        cn = cn & ",tb1.J104104 as tb1_J104104"
        cn = cn & ",tb1.J104105 as tb1_J104105"
        cn = cn & ",tb1.J104106 as tb1_J104106"
        cn = cn & ",tb1.J104107 as tb1_J104107"
        cn = cn & ",tb1.J104108 as tb1_J104108"
        cn = cn & ",tb1.J104109 as tb1_J104109"
        cn = cn & ",tb1.J104110 as tb1_J104110"
        cn = cn & ",tb1.J104111 as tb1_J104111"
        cn = cn & ",tb1.J104112 as tb1_J104112"
        cn = cn & ",tb1.J104113 as tb1_J104113"
        cn = cn & ",tb1.J104114 as tb1_J104114"
        cn = cn & ",tb1.J104115 as tb1_J104115"

        cn = cn & ",tb1.J104401 as tb1_J104401"
        cn = cn & ",tb1.J104402 as tb1_J104402"
        cn = cn & ",tb1.J104403 as tb1_J104403"
        cn = cn & ",tb1.J104404 as tb1_J104404"
        cn = cn & ",tb1.J104405 as tb1_J104405"
        cn = cn & ",tb1.J104406 as tb1_J104406"
        cn = cn & ",tb1.J104407 as tb1_J104407"
        cn = cn & ",tb1.J104408 as tb1_J104408"
        cn = cn & ",tb1.J104409 as tb1_J104409"
        cn = cn & ",tb1.J104410 as tb1_J104410"
        cn = cn & ",tb1.J104411 as tb1_J104411"
        cn = cn & ",tb1.J104412 as tb1_J104412"
        cn = cn & ",tb1.J104413 as tb1_J104413"
        cn = cn & ",tb1.J104414 as tb1_J104414"
        cn = cn & ",tb1.J104415 as tb1_J104415"

        cn = cn & ",tb1.J104501 as tb1_J104501"
        cn = cn & ",tb1.J104502 as tb1_J104502"
        cn = cn & ",tb1.J104503 as tb1_J104503"
        cn = cn & ",tb1.J104504 as tb1_J104504"
        cn = cn & ",tb1.J104505 as tb1_J104505"
        cn = cn & ",tb1.J104506 as tb1_J104506"
        cn = cn & ",tb1.J104507 as tb1_J104507"
        cn = cn & ",tb1.J104508 as tb1_J104508"
        cn = cn & ",tb1.J104509 as tb1_J104509"
        cn = cn & ",tb1.J104510 as tb1_J104510"
        cn = cn & ",tb1.J104511 as tb1_J104511"
        cn = cn & ",tb1.J104512 as tb1_J104512"
        cn = cn & ",tb1.J104513 as tb1_J104513"
        cn = cn & ",tb1.J104514 as tb1_J104514"
        cn = cn & ",tb1.J104515 as tb1_J104515"

        ' tb2.DIV chooses the target column suffix; the other tb2 columns are the values copied
        ' into that suffix.
        cn = cn & ",tb2.DIV as tb2_DIV"
        cn = cn & ",tb2.J0001 as tb2_J0001"
        cn = cn & ",tb2.J0002 as tb2_J0002"
        cn = cn & ",tb2.J0003 as tb2_J0003"
        cn = cn & ",tb2.J0004 as tb2_J0004"
        cn = cn & ",tb2.J0040 as tb2_J0040"
        cn = cn & ",tb2.J0041 as tb2_J0041"
        cn = cn & ",tb2.J0044 as tb2_J0044"

        cn = cn & " from JISY07001 as tb1"
        ' The join is on NENDO, TCD and HCD only, so one JISY07001 row pairs with every work row
        ' of that insurer, one pair per DIV.
        cn = cn & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' With gikbn1 = 0 only the current InsurerNumber qualifies; with 1, every insurer whose
        ' 保険者マスタ.SEL is 1 qualifies; any other value matches nothing. Only JISY07001 rows with DIV
        ' 2 are updated, and tb2.DIV <= 15 keeps the suffix within the 01–15 columns that exist.
        cn = cn & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " _
                & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " _
                & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " _
                & "  " & gikbn1.ToString & " = 0) or " _
                & "( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD)  = 1 " & " and " _
                & "  " & gikbn1.ToString & "= 1)) and " _
                & " tb1.NENDO = tb2.NENDO" & " and " _
                & " tb1.TCD = tb2.TCD" & " and " _
                & " tb1.HCD = tb2.HCD" & " and " _
                & " tb1.DIV = 02" & " and " _
                & " tb2.DIV <= 15"

        '実行
        Try

            ' The reader stays open while ExecuteSql runs each UPDATE, and it is closed in
            ' Finally.
            findData1 = _database.ExecuteSql2(cn)
            Dim sql As String

            If findData1.HasRows = True Then

                Do Until findData1.Read = False

                    ' I.ToString("d2") pads the DIV to two digits, so for DIV 3 "J1001" becomes
                    ' column J100103.
                    Dim I As Integer = findData1("tb2_DIV")

                    sql = "UPDATE JISY07001 SET "

                    ' Text values pass through SqlText and are quoted; the numeric J0041 and J0044
                    ' below are written unquoted.
                    sql = sql & " J1001" & I.ToString("d2") & "='" & SqlText(findData1("tb2_J0001")) & "'"
                    sql = sql & ",J1002" & I.ToString("d2") & "='" & SqlText(findData1("tb2_J0002")) & "'"
                    sql = sql & ",J1003" & I.ToString("d2") & "='" & SqlText(findData1("tb2_J0003")) & "'"
                    sql = sql & ",J1004" & I.ToString("d2") & "='" & SqlText(findData1("tb2_J0004")) & "'"

                    sql = sql & ",J1040" & I.ToString("d2") & "='" & SqlText(findData1("tb2_J0040")) & "'"
                    sql = sql & ",J1041" & I.ToString("d2") & "=" & findData1("tb2_J0041")
                    sql = sql & ",J1044" & I.ToString("d2") & "=" & findData1("tb2_J0044")
                    ' J1045xx is J0041 × J0044 rounded down to 0 decimals and formatted with no
                    ' separators. For example, 1234 × 0.7 = 863.8 is written as 863, and a product
                    ' of 0 is still written as "0".
                    sql = sql & ",J1045" & I.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(findData1("tb2_J0041") * findData1("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' The update targets a single row by PKSEQ, so the same JISY07001 row receives
                    ' one UPDATE per matching DIV, each touching a different column suffix.
                    sql = sql & " where" _
                              & " PKSEQ = " & findData1("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)

                Loop

            Else
                'データなし
            End If

            R = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J06003更13" & " " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure; it stays Nothing if ExecuteSql2
            ' itself threw.
            If findData1 IsNot Nothing Then
                findData1.Dispose()
            End If
        End Try

        Return R

    End Function
#End Region

#Region "J06003更新21処理"
    '------------------------------------------------------------------------
    '　機能：老健計更新処理
    '
    '　引数：gikbn1
    '
    '　戻値：True:成功、False:失敗
    '------------------------------------------------------------------------
    Public Function J06003更21(gikbn1 As Integer) As Boolean
        Dim cn As String  'Sql文
        Dim findData1 As OdbcDataReader = Nothing

        Dim R As Boolean
        R = False

        ' The delete runs before the Try and has no filter, so work rows for every year and
        ' insurer are removed. A failure here surfaces without the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        '被保険者数(J0010),給付割合、給付率
        cn = "select "
        ' These columns feed the insert one-for-one, except J0011/J0014, which are combined, and
        ' J0017, which becomes J0044.
        cn = cn & " tb1.NENDO as tb1_NENDO"
        cn = cn & ",tb1.TUKI as tb1_TUKI"
        cn = cn & ",tb1.TCD as tb1_TCD"
        cn = cn & ",tb1.HCD as tb1_HCD"
        cn = cn & ",tb1.DIV as tb1_DIV"

        cn = cn & ",tb1.CHKKEY as tb1_CHKKEY"

        cn = cn & ",tb1.J0001 as tb1_J0001"
        cn = cn & ",tb1.J0002 as tb1_J0002"
        cn = cn & ",tb1.J0003 as tb1_J0003"
        cn = cn & ",tb1.J0004 as tb1_J0004"
        cn = cn & ",tb1.J0010 as tb1_J0010"
        cn = cn & ",tb1.J0011 as tb1_J0011"
        cn = cn & ",tb1.J0014 as tb1_J0014"
        cn = cn & ",tb1.J0017 as tb1_J0017"

        cn = cn & " from JISY08F21D as tb1"
        ' A row qualifies under the same year, prefecture and gikbn1 rules as 更13. It must also
        ' have a non-empty J0010, HCD in 1–299 and DIV in 1–18. Finally, its own J0011 must be
        ' non-zero, or J0011 must be non-zero on the same insurer's row whose DIV is 18 higher
        ' (DIV 5 pairs with DIV 23).
        cn = cn & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " _
                & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " _
                & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " _
                & "  " & gikbn1.ToString & " = 0) or " _
                & "( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD)  = 1 " & " and " _
                & "  " & gikbn1.ToString & "= 1))" & " and " _
                & " tb1.J0010<>''" & " and " _
                & " tb1.HCD between 001 and 299" & " and " _
                & " tb1.DIV between 01 and 18" & " and " _
                & " (tb1.J0011<>0 " & " or " _
                & " ( (select J0011 from JISY08F21D where " _
                & " NENDO = tb1.NENDO" & " and " _
                & " TCD = tb1.TCD" & " and " _
                & " HCD = tb1.HCD" & " and " _
                & " DIV = tb1.DIV+18) " _
                & "<>0)) "

        Try
            findData1 = _database.ExecuteSql2(cn)
            Dim sql As String
            If findData1.HasRows = True Then

                Do Until findData1.Read = False

                    ' One JISY07WK row is inserted per qualifying source row, keeping its
                    ' NENDO/TCD/HCD/DIV; 更13 later joins on these keys.
                    sql = "insert into JISY07WK("

                    sql = sql & "  NENDO"
                    sql = sql & " ,TUKI"
                    sql = sql & " ,TCD"
                    sql = sql & " ,HCD"
                    sql = sql & " ,DIV"

                    sql = sql & " ,CHKKEY"

                    sql = sql & " ,J0001"
                    sql = sql & " ,J0002"
                    sql = sql & " ,J0003"
                    sql = sql & " ,J0004"

                    sql = sql & " ,J0040"
                    sql = sql & " ,J0041"
                    sql = sql & " ,J0042"
                    sql = sql & " ,J0044"
                    sql = sql & " ,J0045"
                    sql = sql & ")"

                    sql = sql & " values("
                    sql = sql & " '" & SqlText(findData1("tb1_NENDO")) & "'"
                    ' A database-null TUKI is written as SQL null; any other value is quoted text.
                    sql = sql & "," & IIf(IsDBNull(findData1("tb1_TUKI")) = True, "null", "'" & SqlText(findData1("tb1_TUKI")) & "'")
                    ' TCD, HCD and DIV are written unquoted as numbers, matching the numeric
                    ' comparisons used on them in the queries.
                    sql = sql & "," & findData1("tb1_TCD").ToString
                    sql = sql & "," & findData1("tb1_HCD").ToString
                    sql = sql & "," & findData1("tb1_DIV").ToString

                    sql = sql & ",'" & SqlText(findData1("tb1_CHKKEY")) & "'"

                    sql = sql & ",'" & SqlText(findData1("tb1_J0001")) & "'"
                    sql = sql & ",'" & SqlText(findData1("tb1_J0002")) & "'"
                    sql = sql & ",'" & SqlText(findData1("tb1_J0003")) & "'"
                    sql = sql & ",'" & SqlText(findData1("tb1_J0004")) & "'"

                    ' J0010 from the source is stored in the work table's J0040 column, which 更13
                    ' copies into J1040xx.
                    sql = sql & ",'" & SqlText(findData1("tb1_J0010")) & "'"
                    ' J0041 is this row's J0011 − J0014 plus Refer2's value of J0011−J0014 for the
                    ' DIV+18 row. Because + binds tighter than &, the DIV+18 sum is computed
                    ' before being joined into the condition text. For example, DIV 5 with J0011 =
                    ' 100 and J0014 = 20, plus 30 from DIV 23, stores 110.
                    sql = sql & "," & (findData1("tb1_J0011") - findData1("tb1_J0014") + Refer2("JISY08F21D", "J0011-J0014", "NENDO = '" & SqlText(findData1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & findData1("tb1_TCD") & " And " & "HCD" & " = " & findData1("tb1_HCD") & " And " & "DIV" & " = " & findData1("tb1_DIV") + 18, "")).ToString
                    ' J0042 and J0045 are always inserted as 0, and J0044 takes the source J0017.
                    sql = sql & ",0"
                    sql = sql & "," & findData1("tb1_J0017").ToString
                    sql = sql & ",0"
                    sql = sql & ");"


                    _database.ExecuteSql(sql)

                Loop

            Else
                'データなし
            End If

            ' Reaching this line means every insert ran; an empty result also returns True with
            ' the work table left empty.
            R = True

        Catch ex As Exception
            ' As in 更13, the failure is rethrown with the method name and the original exception
            ' attached.
            Throw New Exception("J06003更21" & " " & ex.Message, ex)
        Finally
            If findData1 IsNot Nothing Then
                findData1.Dispose()
            End If
        End Try

        Return R

    End Function
#End Region


End Class
