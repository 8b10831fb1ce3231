' Copies per-division figures from JISY08F21A into the numbered column groups of JISY07001A, using
' JISY07WK as a staging table. J06005更21 empties JISY07WK, then inserts one row for each
' qualifying JISY08F21A row, netting J0011 against J0014 and adding the same difference from the
' row 18 divisions higher. J06005更13 joins each JISY07001A row to the JISY07WK rows with the same
' NENDO, TCD and HCD, and writes each staged row into the column group whose last two digits are
' that row's DIV. J06005更21 must therefore run before J06005更13 for the staged data to be current.
' Both methods share the FiscalYear, PrefectureNumber and InsurerNumber filter and the gikbn1
' switch, and each either returns True or throws.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ClsKousinJ

#Region "○更新"

    ''' <summary>
    ''' 更新1-3
    ''' </summary>
    Public Function J06005更13(gikbn1 As Integer) As Boolean

        Dim myDR1 As OdbcDataReader = Nothing
        ' Set to True only after the loop completes; any failure is rethrown by the Catch, so the
        ' caller gets either True or an exception, never False.
        Dim fn_return As Boolean = False

        Dim strSQL As String
        Dim strSQLUPD As String
        ' DIV of the current JISY07WK row; it decides which numbered column group of JISY07001A
        ' the UPDATE writes.
        Dim keep_Div As Integer


        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J100101 as tb1_J100101"
        strSQL += ",tb1.J100102 as tb1_J100102"
        strSQL += ",tb1.J100103 as tb1_J100103"
        strSQL += ",tb1.J100104 as tb1_J100104"
        strSQL += ",tb1.J100105 as tb1_J100105"
        strSQL += ",tb1.J100106 as tb1_J100106"
        strSQL += ",tb1.J100107 as tb1_J100107"
        strSQL += ",tb1.J100108 as tb1_J100108"
        strSQL += ",tb1.J100109 as tb1_J100109"
        strSQL += ",tb1.J100110 as tb1_J100110"
        strSQL += ",tb1.J100111 as tb1_J100111"
        strSQL += ",tb1.J100112 as tb1_J100112"
        strSQL += ",tb1.J100113 as tb1_J100113"
        strSQL += ",tb1.J100114 as tb1_J100114"
        strSQL += ",tb1.J100115 as tb1_J100115"

        strSQL += ",tb1.J100201 as tb1_J100201"
        strSQL += ",tb1.J100202 as tb1_J100202"
        strSQL += ",tb1.J100203 as tb1_J100203"
        strSQL += ",tb1.J100204 as tb1_J100204"
        strSQL += ",tb1.J100205 as tb1_J100205"
        strSQL += ",tb1.J100206 as tb1_J100206"
        strSQL += ",tb1.J100207 as tb1_J100207"
        strSQL += ",tb1.J100208 as tb1_J100208"
        strSQL += ",tb1.J100209 as tb1_J100209"
        strSQL += ",tb1.J100210 as tb1_J100210"
        strSQL += ",tb1.J100211 as tb1_J100211"
        strSQL += ",tb1.J100212 as tb1_J100212"
        strSQL += ",tb1.J100213 as tb1_J100213"
        strSQL += ",tb1.J100214 as tb1_J100214"
        strSQL += ",tb1.J100215 as tb1_J100215"

        strSQL += ",tb1.J100301 as tb1_J100301"
        strSQL += ",tb1.J100302 as tb1_J100302"
        strSQL += ",tb1.J100303 as tb1_J100303"
        strSQL += ",tb1.J100304 as tb1_J100304"
        strSQL += ",tb1.J100305 as tb1_J100305"
        strSQL += ",tb1.J100306 as tb1_J100306"
        strSQL += ",tb1.J100307 as tb1_J100307"
        strSQL += ",tb1.J100308 as tb1_J100308"
        strSQL += ",tb1.J100309 as tb1_J100309"
        strSQL += ",tb1.J100310 as tb1_J100310"
        strSQL += ",tb1.J100311 as tb1_J100311"
        strSQL += ",tb1.J100312 as tb1_J100312"
        strSQL += ",tb1.J100313 as tb1_J100313"
        strSQL += ",tb1.J100314 as tb1_J100314"
        strSQL += ",tb1.J100315 as tb1_J100315"

        strSQL += ",tb1.J100401 as tb1_J100401"
        strSQL += ",tb1.J100402 as tb1_J100402"
        strSQL += ",tb1.J100403 as tb1_J100403"
        strSQL += ",tb1.J100404 as tb1_J100404"
        strSQL += ",tb1.J100405 as tb1_J100405"
        strSQL += ",tb1.J100406 as tb1_J100406"
        strSQL += ",tb1.J100407 as tb1_J100407"
        strSQL += ",tb1.J100408 as tb1_J100408"
        strSQL += ",tb1.J100409 as tb1_J100409"
        strSQL += ",tb1.J100410 as tb1_J100410"
        strSQL += ",tb1.J100411 as tb1_J100411"
        strSQL += ",tb1.J100412 as tb1_J100412"
        strSQL += ",tb1.J100413 as tb1_J100413"
        strSQL += ",tb1.J100414 as tb1_J100414"
        strSQL += ",tb1.J100415 as tb1_J100415"

        strSQL += ",tb1.J104001 as tb1_J104001"
        strSQL += ",tb1.J104002 as tb1_J104002"
        strSQL += ",tb1.J104003 as tb1_J104003"
        strSQL += ",tb1.J104004 as tb1_J104004"
        strSQL += ",tb1.J104005 as tb1_J104005"
        strSQL += ",tb1.J104006 as tb1_J104006"
        strSQL += ",tb1.J104007 as tb1_J104007"
        strSQL += ",tb1.J104008 as tb1_J104008"
        strSQL += ",tb1.J104009 as tb1_J104009"
        strSQL += ",tb1.J104010 as tb1_J104010"
        strSQL += ",tb1.J104011 as tb1_J104011"
        strSQL += ",tb1.J104012 as tb1_J104012"
        strSQL += ",tb1.J104013 as tb1_J104013"
        strSQL += ",tb1.J104014 as tb1_J104014"
        strSQL += ",tb1.J104015 as tb1_J104015"

        strSQL += ",tb1.J104101 as tb1_J104101"
        strSQL += ",tb1.J104102 as tb1_J104102"
        strSQL += ",tb1.J104103 as tb1_J104103"
        strSQL += ",tb1.J104104 as tb1_J104104"
        strSQL += ",tb1.J104105 as tb1_J104105"
        strSQL += ",tb1.J104106 as tb1_J104106"
        strSQL += ",tb1.J104107 as tb1_J104107"
        strSQL += ",tb1.J104108 as tb1_J104108"
        strSQL += ",tb1.J104109 as tb1_J104109"
        strSQL += ",tb1.J104110 as tb1_J104110"
        strSQL += ",tb1.J104111 as tb1_J104111"
        strSQL += ",tb1.J104112 as tb1_J104112"
        strSQL += ",tb1.J104113 as tb1_J104113"
        strSQL += ",tb1.J104114 as tb1_J104114"
        strSQL += ",tb1.J104115 as tb1_J104115"

        strSQL += ",tb1.J104401 as tb1_J104401"
        strSQL += ",tb1.J104402 as tb1_J104402"
        strSQL += ",tb1.J104403 as tb1_J104403"
        strSQL += ",tb1.J104404 as tb1_J104404"
        strSQL += ",tb1.J104405 as tb1_J104405"
        strSQL += ",tb1.J104406 as tb1_J104406"
        strSQL += ",tb1.J104407 as tb1_J104407"
        strSQL += ",tb1.J104408 as tb1_J104408"
        strSQL += ",tb1.J104409 as tb1_J104409"
        strSQL += ",tb1.J104410 as tb1_J104410"
        strSQL += ",tb1.J104411 as tb1_J104411"
        strSQL += ",tb1.J104412 as tb1_J104412"
        strSQL += ",tb1.J104413 as tb1_J104413"
        strSQL += ",tb1.J104414 as tb1_J104414"
        strSQL += ",tb1.J104415 as tb1_J104415"

        strSQL += ",tb1.J104501 as tb1_J104501"
        strSQL += ",tb1.J104502 as tb1_J104502"
        strSQL += ",tb1.J104503 as tb1_J104503"
        strSQL += ",tb1.J104504 as tb1_J104504"
        strSQL += ",tb1.J104505 as tb1_J104505"
        strSQL += ",tb1.J104506 as tb1_J104506"
        strSQL += ",tb1.J104507 as tb1_J104507"
        strSQL += ",tb1.J104508 as tb1_J104508"
        strSQL += ",tb1.J104509 as tb1_J104509"
        strSQL += ",tb1.J104510 as tb1_J104510"
        strSQL += ",tb1.J104511 as tb1_J104511"
        strSQL += ",tb1.J104512 as tb1_J104512"
        strSQL += ",tb1.J104513 as tb1_J104513"
        strSQL += ",tb1.J104514 as tb1_J104514"
        strSQL += ",tb1.J104515 as tb1_J104515"

        ' Staged values written by J06005更21: tb2_DIV picks the target column suffix, and the
        ' J00xx fields become the new values.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"

        strSQL += " from JISY07001A as tb1"
        ' The join is on NENDO, TCD and HCD only, so a JISY07001A row comes back once per matching
        ' JISY07WK row, and each of those passes updates a different DIV-numbered column group of
        ' that same row.
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear is embedded as a quoted string, while PrefectureNumber and InsurerNumber are
        ' embedded as bare numbers.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 chooses the scope: 0 keeps only insurer InsurerNumber, and 1 keeps every insurer
        ' whose SEL in 保険者マスタ is 1. Any other value matches neither branch, so no rows come back
        ' and the method returns True without updating anything.
        strSQL += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        strSQL += "  and   " & gikbn1.ToString & " = 0)"                     ''20230120
        strSQL += " or ( (select SEL from 保険者マスタ where "
        strSQL += " TCD = tb1.TCD "
        strSQL += " and  HCD = tb1.HCD) "
        strSQL += " = 1"
        strSQL += "  and   " & gikbn1.ToString & "= 1))"               ''20230120
        strSQL += " and  tb1.NENDO = tb2.NENDO"
        strSQL += "  and  tb1.TCD = tb2.TCD"
        strSQL += "  and  tb1.HCD = tb2.HCD"
        ' Caps the suffix at 15; J06005更21 stages DIV 1 to 18, so staged rows with DIV 16 to 18
        ' are not copied here.
        strSQL += "  and  tb2.DIV <= 15"

        Try
            '2022 Change----------------------------------------------------------------
            myDR1 = _database.ExecuteSql2(strSQL)
            '---------------------------------------------------------------------------

            If myDR1.HasRows Then
                While myDR1.Read

                    ' Converted to Integer so that ToString("d2") can zero-pad it; for example,
                    ' DIV 7 gives suffix 07, and the first column becomes J100107.
                    keep_Div = CInt(myDR1("tb2_DIV"))
                    strSQLUPD = "UPDATE JISY07001A SET "
                    '月指定

                    strSQLUPD += " J1001" + keep_Div.ToString("d2") & "=" + SqlQuote(myDR1("tb2_J0001"))

                    strSQLUPD += ",J1002" + keep_Div.ToString("d2") & "=" + SqlQuote(myDR1("tb2_J0002"))
                    ''20220518
                    strSQLUPD += ",J1003" + keep_Div.ToString("d2") & "=" + SqlQuote(myDR1("tb2_J0003"))
                    strSQLUPD += ",J1004" + keep_Div.ToString("d2") & "=" + SqlQuote(myDR1("tb2_J0004"))

                    ' J0040 holds the J0010 text that J06005更21 stages, and it is copied into the
                    ' J1040 group.
                    strSQLUPD += ",J1040" + keep_Div.ToString("d2") & "=" + SqlQuote(myDR1("tb2_J0040"))  ''20220824

                    ' J0041 and J0044 are appended unquoted, as numbers.
                    strSQLUPD += ",J1041" + keep_Div.ToString("d2") + "=" & myDR1("tb2_J0041")  ''20220518
                    strSQLUPD += ",J1044" + keep_Div.ToString("d2") + "=" & myDR1("tb2_J0044")

                    ' J1045nn is J0041 × J0044 passed through _common.Round with 0 digits and
                    ' ROUND_DOWN, then formatted with at least one digit and no grouping
                    ' separators; for example, 3 × 1250 is written as 3750, and a zero product is
                    ' written as 0.
                    strSQLUPD += ",J1045" + keep_Div.ToString("d2") + "=" + String.Format("{0:###########0}", _common.Round(CType(myDR1("tb2_J0041") * myDR1("tb2_J0044"), Decimal), 0, enmRoundType.ROUND_DOWN)) ''20220518

                    ' Targets one JISY07001A row by its PKSEQ, so each statement changes only the
                    ' columns of one DIV on one row.
                    strSQLUPD += " where PKSEQ = " & myDR1("tb1_PKSEQ") & ";"

                    '2022 Change----------------------------------------------------------------
                    _database.ExecuteSql(strSQLUPD)               '更新SQL発行
                    '------------------------------------------------------------------------------

                End While
            End If

            ' Also reached when the query returns no rows, so an empty staging match still counts
            ' as success.
            fn_return = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as InnerException; no
            ' rollback is issued here for updates already sent for earlier rows.
            Throw New Exception("J06005更13 " + ex.Message, ex)
        Finally

            ' Disposes the reader on both the success path and the exception path.
            If Not (myDR1 Is Nothing) Then
                myDR1.Dispose()
            End If

        End Try

        Return fn_return
    End Function

    ''' <summary>
    ''' 更新2-1
    ''' </summary>
    Public Function J06005更21(gikbn1 As Integer) As Boolean

        Dim myDR1 As OdbcDataReader = Nothing
        ' As in J06005更13, the result is True on completion, even with no rows, and otherwise an
        ' exception.
        Dim fn_return As Boolean = False

        ' JISY07WK is emptied before the select below with no WHERE, so staging rows for every
        ' year, prefecture and insurer are removed. This happens even when gikbn1 matches nothing,
        ' in which case the table is left empty.
        Dim strSQL As String

        ''20220829ＤＥＬＥＴＥ条件　修正
        '2022 Change----------------------------------------------------------------
        _database.ExecuteSql("Delete From JISY07WK") '去年データー(ワーク）を消す
        '---------------------------------------------------------------------------


        ''''''''''''''去年データ---------------------------------テーブル　
        strSQL = "select "
        ' Only the columns that feed JISY07WK are read: tb1_J0011 and tb1_J0014 form the net
        ' amount, and tb1_J0017 is carried into J0044.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J0001 as tb1_J0001"
        strSQL += ",tb1.J0002 as tb1_J0002"
        strSQL += ",tb1.J0003 as tb1_J0003"
        strSQL += ",tb1.J0004 as tb1_J0004"
        strSQL += ",tb1.J0010 as tb1_J0010"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0014 as tb1_J0014"
        strSQL += ",tb1.J0017 as tb1_J0017"

        strSQL += " from JISY08F21A as tb1"
        ' Uses the same year, prefecture and gikbn1 scope as J06005更13, so both methods cover the
        ' same insurers.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        strSQL += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        strSQL += "  and   " & gikbn1.ToString & " = 0)"                   ''20230120
        strSQL += " or ( (select SEL from 保険者マスタ where "
        strSQL += " TCD = tb1.TCD "
        strSQL += " and  HCD = tb1.HCD) "
        strSQL += " = 1"
        strSQL += "  and   " & gikbn1.ToString & "= 1))"            ''20230120

        ' A row needs a non-empty J0010, since that value becomes the staged J0040.
        strSQL += "  and  tb1.J0010<>''"
        ' The leading zeros are just numeric literals, so the filter keeps HCD 1 to 299 and DIV 1
        ' to 18; the companion rows at DIV+18 (19 to 36) are read only through the subquery and
        ' Refer2.
        strSQL += "  and  tb1.HCD between 001 and 299"
        strSQL += "  and  tb1.DIV between 01 and 18"
        ' A division is kept if its own J0011 or the J0011 of its companion row at DIV+18 is
        ' non-zero; for example, DIV 5 qualifies when DIV 23 has J0011 = 4, even if DIV 5 has 0.
        strSQL += "  and  (tb1.J0011<>0 " + " or "
        strSQL += " ( (select J0011 from JISY08F21A where "
        strSQL += " NENDO = tb1.NENDO "
        strSQL += " and  TCD = tb1.TCD "
        strSQL += " and  HCD = tb1.HCD "
        strSQL += " and  DIV = tb1.DIV+18) <>0)) "

        Try
            ''2022 Change--
            myDR1 = _database.ExecuteSql2(strSQL)
            ''---------------------------------------------------------------

            If myDR1.HasRows Then
                ' Each selected row produces exactly one INSERT into JISY07WK.
                While myDR1.Read

                    Dim wstr As String

                    '------------>20200304 1-a col PKSEQを排除
                    wstr = "insert into JISY07WK("
                    ' PKSEQ is not listed, so its value is left to the table definition.
                    wstr += "  NENDO"
                    wstr += " ,TUKI"
                    wstr += " ,TCD"
                    wstr += " ,HCD"
                    wstr += " ,DIV"
                    wstr += " ,CHKKEY"
                    wstr += " ,J0001"
                    wstr += " ,J0002"
                    wstr += " ,J0003"
                    wstr += " ,J0004"
                    ' The value list below is positional: J0010 goes into J0040, the net amount
                    ' into J0041, and J0017 into J0044, while J0042 and J0045 receive 0.
                    wstr += " ,J0040"
                    wstr += " ,J0041"
                    wstr += " ,J0042"      ''日数
                    wstr += " ,J0044"
                    wstr += " ,J0045"
                    wstr += ")"
                    wstr += " values("

                    wstr += " " + SqlQuote(myDR1("tb1_NENDO"))
                    ' A NULL TUKI is written as the SQL keyword null rather than being passed to
                    ' SqlQuote.
                    wstr += "," + IIf(IsDBNull(myDR1("tb1_TUKI")), "null", SqlQuote(myDR1("tb1_TUKI")))
                    ' TCD, HCD and DIV are appended unquoted, as numbers.
                    wstr += "," + myDR1("tb1_TCD").ToString
                    wstr += "," + myDR1("tb1_HCD").ToString
                    wstr += "," + myDR1("tb1_DIV").ToString
                    wstr += "," + SqlQuote(myDR1("tb1_CHKKEY"))
                    wstr += "," + SqlQuote(myDR1("tb1_J0001"))
                    wstr += "," + SqlQuote(myDR1("tb1_J0002"))
                    wstr += "," + SqlQuote(myDR1("tb1_J0003"))      ''20230120
                    wstr += "," + SqlQuote(myDR1("tb1_J0004"))
                    wstr += "," + SqlQuote(myDR1("tb1_J0010"))
                    ' J0041 is this row's J0011 − J0014 plus the J0011-J0014 value that Refer2
                    ' returns for the same NENDO, TCD and HCD at DIV+18; for example, DIV 5 with
                    ' 10 and 2, plus 4 from DIV 23, stages 12. Because + binds tighter than &, DIV
                    ' + 18 is added before it is joined into the condition, giving DIV = 23.
                    wstr += "," + (myDR1("tb1_J0011") - myDR1("tb1_J0014") _
                        + Refer2("JISY08F21A", "J0011-J0014", "NENDO = " & SqlQuote(myDR1("tb1_NENDO")) _
                        & " And " & "TCD" & " = " & myDR1("tb1_TCD") & " And " & "HCD" & " = " & myDR1("tb1_HCD") & " And " & "DIV" & " = " & myDR1("tb1_DIV") + 18, "")).ToString
                    wstr += ",0"
                    wstr += "," + myDR1("tb1_J0017").ToString

                    wstr += ",0"
                    wstr += ");"

                    '2022 Change----------------------------------------------------------------
                    _database.ExecuteSql(wstr)               '更新SQL発行
                    '------------------------------------------------------------------------------

                End While
            End If

            fn_return = True

        Catch ex As Exception
            ' Wrapped the same way as in J06005更13. The DELETE above runs outside this Try, so a
            ' failure there propagates unwrapped, and rows inserted before a failure here are not
            ' removed by this method.
            Throw New Exception("J06005更21 " + ex.Message, ex)
        Finally
            If Not (myDR1 Is Nothing) Then
                myDR1.Dispose()
            End If
        End Try

        Return fn_return
    End Function

#End Region

End Class
