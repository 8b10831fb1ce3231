' Builds report rows for the fiscal year, prefecture and insurer held in the class's FiscalYear,
' PrefectureNumber and InsurerNumber, selected through a gikbn1 switch, and writes the results
' with _database one statement per row. J06003更11 empties JISY07WK and refills it from JISY08F11C.
' Each copied row gets key and text columns plus a J0041 total that combines the row with its
' companion row whose DIV is 30 higher. J06003更12 resets the J1001xx–J1045xx columns of JISY07001
' rows with DIV 2, row by row, keyed on PKSEQ. Both methods return True after their loop, wrap any
' failure in an exception prefixed with the method name, and dispose their reader in Finally.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Rebuilds JISY07WK from matching JISY08F11C rows. The False set first is never what a caller
    ''' sees, because the method either reaches the True assignment or throws.
    ''' </summary>
    Public Function J06003更11(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the select itself
        ' throws.
        Dim rs_JISY08F11C As OdbcDataReader = Nothing
        J06003更11 = False

        ' Runs before the Try, so every call starts from an empty work table and rows from any
        ' earlier call are gone. A failure here propagates without the "J06003更11" prefix.
        _database.ExecuteSql("Delete From JISY07WK")


        ' Each column is aliased with a tb1_ prefix, and the reader lookups below use those
        ' aliases, not the raw column names.
        Dim strsql As String = "select "

        strsql += " tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.DIV as tb1_DIV"
        strsql += ",tb1.CHKKEY as tb1_CHKKEY"
        strsql += ",tb1.J0001 as tb1_J0001"
        strsql += ",tb1.J0002 as tb1_J0002"
        strsql += ",tb1.J0003 as tb1_J0003"
        strsql += ",tb1.J0004 as tb1_J0004"
        strsql += ",tb1.J0010 as tb1_J0010"
        strsql += ",tb1.J0011 as tb1_J0011"
        strsql += ",tb1.J0014 as tb1_J0014"
        strsql += ",tb1.J0017 as tb1_J0017"

        strsql += " from JISY08F11C as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD below are compared as unquoted
        ' numbers.
        strsql += "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        strsql += "  and  tb1.TCD = " & " " & PrefectureNumber.ToString
        ' gikbn1 chooses between two filters. With gikbn1 = 0 and InsurerNumber = 5 the text
        ' becomes "tb1.HCD = 5 and 0 = 0", so only HCD 5 matches. With gikbn1 = 1 that branch
        ' fails on "1 = 0", and rows match when their 保険者マスタ row for the same TCD/HCD has SEL = 1.
        ' Any other gikbn1 value matches nothing.
        strsql += "  and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " &
                       "  " & gikbn1.ToString & " = 0)" & " or ( " &
                       "(select SEL from 保険者マスタ where " &
                       " TCD = tb1.TCD " &
                       " and  HCD = tb1.HCD) " &
                       " = 1  and  " & " " & gikbn1.ToString & "= 1))"
        ' Rows with an empty J0010 are skipped. That value is later copied into J0040.
        strsql += "  and  tb1.J0010<>''"
        ' HCD is limited to 1–299. Leading zeros in these numeric literals have no effect.
        strsql += "  and  tb1.HCD between 001 and 299"
        ' Only DIV 1–30 rows are driven here. The rows with DIV 31–60 serve only as companions,
        ' reached by the subquery below and by Refer2, and are never inserted themselves.
        strsql += "  and  tb1.DIV between 01 and 30"
        ' A row is kept if its own J0011 is nonzero or its companion row (same NENDO/TCD/HCD, DIV
        ' + 30) has a nonzero J0011. If there is no companion, the subquery yields null, the
        ' comparison is not true, and only the row's own J0011 decides.
        strsql += "  and  (tb1.J0011<>0 " & " or " & " ( " &
                       "(select J0011 from JISY08F11C where " &
                       " NENDO = tb1.NENDO" &
                       "  and  TCD = tb1.TCD" &
                       "  and  HCD = tb1.HCD" &
                       "  and  DIV = tb1.DIV+30) " &
                       "<>0)) "

        Try
            rs_JISY08F11C = _database.ExecuteSql2(strsql)

            ' With no matching rows the loop is skipped and JISY07WK stays empty, yet the method
            ' still returns True.
            If rs_JISY08F11C.HasRows Then

                While rs_JISY08F11C.Read

                    ' Values are appended positionally, so their order must match this column
                    ' list: J0010 lands in J0040, the computed total in J0041, zero in J0042,
                    ' J0017 in J0044 and zero in J0045.
                    Dim strsql3 As String = "insert into JISY07WK("
                    strsql3 += "  NENDO"
                    strsql3 += " ,TUKI"
                    strsql3 += " ,TCD"
                    strsql3 += " ,HCD"
                    strsql3 += " ,DIV"
                    strsql3 += " ,CHKKEY"
                    strsql3 += " ,J0001"
                    strsql3 += " ,J0002"
                    strsql3 += " ,J0003"
                    strsql3 += " ,J0004"
                    strsql3 += " ,J0040"
                    strsql3 += " ,J0041"
                    strsql3 += " ,J0042"
                    strsql3 += " ,J0044"
                    strsql3 += " ,J0045"
                    strsql3 += ")"
                    strsql3 += " values("

                    ' Text values have single quotes doubled so they survive inside the quoted SQL
                    ' literal.
                    strsql3 += " '" & rs_JISY08F11C("tb1_NENDO").ToString().Replace("'", "''") & "'"

                    ' A null TUKI is written as SQL null, anything else as quoted text. IIf
                    ' evaluates both branches, which is harmless here because DBNull.ToString
                    ' yields an empty string.
                    strsql3 += "," + IIf(IsDBNull(rs_JISY08F11C("tb1_TUKI")), "null", "'" & rs_JISY08F11C("tb1_TUKI").ToString().Replace("'", "''") & "'")

                    ' TCD, HCD and DIV are inserted unquoted as numbers.
                    strsql3 += "," & rs_JISY08F11C("tb1_TCD").ToString

                    strsql3 += "," & rs_JISY08F11C("tb1_HCD").ToString

                    strsql3 += "," & rs_JISY08F11C("tb1_DIV").ToString

                    strsql3 += "," & "'" & rs_JISY08F11C("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    strsql3 += "," & "'" & rs_JISY08F11C("tb1_J0001").ToString().Replace("'", "''") & "'"
                    strsql3 += "," & "'" & rs_JISY08F11C("tb1_J0002").ToString().Replace("'", "''") & "'"
                    strsql3 += "," & "'" & rs_JISY08F11C("tb1_J0003").ToString().Replace("'", "''") & "'"
                    strsql3 += "," & "'" & rs_JISY08F11C("tb1_J0004").ToString().Replace("'", "''") & "'"
                    ' J0010 fills the J0040 column, by position in the column list above.
                    strsql3 += "," & "'" & rs_JISY08F11C("tb1_J0010").ToString().Replace("'", "''") & "'"

                    ' J0041 = (J0011 − J0014) of this row plus Refer2's "J0011-J0014" for the
                    ' companion row. "+" binds tighter than "&", so tb1_DIV + 30 is added
                    ' numerically before it is joined into the condition. Example: J0011 500 and
                    ' J0014 120 give 380; a companion with J0011 80 and J0014 30 adds 50, so 430
                    ' is stored.
                    strsql3 += "," & ((rs_JISY08F11C("tb1_J0011") - rs_JISY08F11C("tb1_J0014")) + Refer2("JISY08F11C", "J0011-J0014",
                                                                                   "NENDO = '" & rs_JISY08F11C("tb1_NENDO").ToString().Replace("'", "''") & "'" & " And " & "TCD" & " = " & rs_JISY08F11C("tb1_TCD") & " And " & "HCD" & " = " & rs_JISY08F11C("tb1_HCD") & " And " & "DIV" & " = " & rs_JISY08F11C("tb1_DIV") + 30, "")).ToString

                    ' J0042 always starts at 0 in the work table.
                    strsql3 += "," & 0

                    ' J0017 goes unquoted into J0044.
                    strsql3 += "," & rs_JISY08F11C("tb1_J0017").ToString

                    ' J0045 is likewise always 0.
                    strsql3 += "," & 0

                    strsql3 += ");"

                    ' One INSERT is executed per reader row while the reader is still being
                    ' iterated.
                    _database.ExecuteSql(strsql3)

                End While

            End If

            ' Reached only after every row has been inserted. Exit Function still runs the Finally
            ' block.
            J06003更11 = True

            Exit Function

        Catch ex As Exception
            ' Every failure inside the Try, from the select or from any insert, resurfaces with
            ' the method name prefixed and the original exception kept as inner exception.
            Throw New Exception("J06003更11 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The reader is Nothing here only if ExecuteSql2
            ' threw before returning.
            If rs_JISY08F11C IsNot Nothing Then rs_JISY08F11C.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Resets reporting columns in JISY07001 in place, with no work table involved. The return
    ''' value follows the same rule as J06003更11: True after the loop, otherwise an exception.
    ''' </summary>
    Public Function J06003更12(ByVal gikbn1 As Integer) As Boolean

        Dim rs_JISY07001 As OdbcDataReader = Nothing
        J06003更12 = False

        ' Of the selected columns, only PKSEQ is read inside the loop, to address the update.
        Dim strsql As String = "select "

        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.DIV as tb1_DIV"
        strsql += ",tb1.CHKKEY as tb1_CHKKEY"
        strsql += ",tb1.J100101 as tb1_J100101"
        strsql += ",tb1.J100102 as tb1_J100102"
        strsql += ",tb1.J100103 as tb1_J100103"
        strsql += ",tb1.J100104 as tb1_J100104"
        strsql += ",tb1.J100105 as tb1_J100105"
        strsql += ",tb1.J100106 as tb1_J100106"
        strsql += ",tb1.J100107 as tb1_J100107"
        strsql += ",tb1.J100108 as tb1_J100108"
        strsql += ",tb1.J100109 as tb1_J100109"
        strsql += ",tb1.J100110 as tb1_J100110"
        strsql += ",tb1.J100111 as tb1_J100111"
        strsql += ",tb1.J100112 as tb1_J100112"
        strsql += ",tb1.J100113 as tb1_J100113"
        strsql += ",tb1.J100114 as tb1_J100114"
        strsql += ",tb1.J100115 as tb1_J100115"
        strsql += ",tb1.J100201 as tb1_J100201"
        strsql += ",tb1.J100202 as tb1_J100202"
        strsql += ",tb1.J100203 as tb1_J100203"
        strsql += ",tb1.J100204 as tb1_J100204"
        strsql += ",tb1.J100205 as tb1_J100205"
        strsql += ",tb1.J100206 as tb1_J100206"
        strsql += ",tb1.J100207 as tb1_J100207"
        strsql += ",tb1.J100208 as tb1_J100208"
        strsql += ",tb1.J100209 as tb1_J100209"
        strsql += ",tb1.J100210 as tb1_J100210"
        strsql += ",tb1.J100211 as tb1_J100211"
        strsql += ",tb1.J100212 as tb1_J100212"
        strsql += ",tb1.J100213 as tb1_J100213"
        strsql += ",tb1.J100214 as tb1_J100214"
        strsql += ",tb1.J100215 as tb1_J100215"
        strsql += ",tb1.J100301 as tb1_J100301"
        strsql += ",tb1.J100302 as tb1_J100302"
        strsql += ",tb1.J100303 as tb1_J100303"
        strsql += ",tb1.J100304 as tb1_J100304"
        strsql += ",tb1.J100305 as tb1_J100305"
        strsql += ",tb1.J100306 as tb1_J100306"
        strsql += ",tb1.J100307 as tb1_J100307"
        strsql += ",tb1.J100308 as tb1_J100308"
        strsql += ",tb1.J100309 as tb1_J100309"
        strsql += ",tb1.J100310 as tb1_J100310"
        strsql += ",tb1.J100311 as tb1_J100311"
        strsql += ",tb1.J100312 as tb1_J100312"
        strsql += ",tb1.J100313 as tb1_J100313"
        strsql += ",tb1.J100314 as tb1_J100314"
        strsql += ",tb1.J100315 as tb1_J100315"
        strsql += ",tb1.J100401 as tb1_J100401"
        strsql += ",tb1.J100402 as tb1_J100402"
        strsql += ",tb1.J100403 as tb1_J100403"
        strsql += ",tb1.J100404 as tb1_J100404"
        strsql += ",tb1.J100405 as tb1_J100405"
        strsql += ",tb1.J100406 as tb1_J100406"
        strsql += ",tb1.J100407 as tb1_J100407"
        strsql += ",tb1.J100408 as tb1_J100408"
        strsql += ",tb1.J100409 as tb1_J100409"
        strsql += ",tb1.J100410 as tb1_J100410"
        strsql += ",tb1.J100411 as tb1_J100411"
        strsql += ",tb1.J100412 as tb1_J100412"
        strsql += ",tb1.J100413 as tb1_J100413"
        strsql += ",tb1.J100414 as tb1_J100414"
        strsql += ",tb1.J100415 as tb1_J100415"
        strsql += ",tb1.J104001 as tb1_J104001"
        strsql += ",tb1.J104002 as tb1_J104002"
        strsql += ",tb1.J104003 as tb1_J104003"
        strsql += ",tb1.J104004 as tb1_J104004"
        strsql += ",tb1.J104005 as tb1_J104005"
        strsql += ",tb1.J104006 as tb1_J104006"
        strsql += ",tb1.J104007 as tb1_J104007"
        strsql += ",tb1.J104008 as tb1_J104008"
        strsql += ",tb1.J104009 as tb1_J104009"
        strsql += ",tb1.J104010 as tb1_J104010"
        strsql += ",tb1.J104011 as tb1_J104011"
        strsql += ",tb1.J104012 as tb1_J104012"
        strsql += ",tb1.J104013 as tb1_J104013"
        strsql += ",tb1.J104014 as tb1_J104014"
        strsql += ",tb1.J104015 as tb1_J104015"
        strsql += ",tb1.J104101 as tb1_J104101"
        strsql += ",tb1.J104102 as tb1_J104102"
        strsql += ",tb1.J104103 as tb1_J104103"
        strsql += ",tb1.J104104 as tb1_J104104"
        strsql += ",tb1.J104105 as tb1_J104105"
        strsql += ",tb1.J104106 as tb1_J104106"
        strsql += ",tb1.J104107 as tb1_J104107"
        strsql += ",tb1.J104108 as tb1_J104108"
        strsql += ",tb1.J104109 as tb1_J104109"
        strsql += ",tb1.J104110 as tb1_J104110"
        strsql += ",tb1.J104111 as tb1_J104111"
        strsql += ",tb1.J104112 as tb1_J104112"
        strsql += ",tb1.J104113 as tb1_J104113"
        strsql += ",tb1.J104114 as tb1_J104114"
        strsql += ",tb1.J104115 as tb1_J104115"
        strsql += ",tb1.J104401 as tb1_J104401"
        strsql += ",tb1.J104402 as tb1_J104402"
        strsql += ",tb1.J104403 as tb1_J104403"
        strsql += ",tb1.J104404 as tb1_J104404"
        strsql += ",tb1.J104405 as tb1_J104405"
        strsql += ",tb1.J104406 as tb1_J104406"
        strsql += ",tb1.J104407 as tb1_J104407"
        strsql += ",tb1.J104408 as tb1_J104408"
        strsql += ",tb1.J104409 as tb1_J104409"
        strsql += ",tb1.J104410 as tb1_J104410"
        strsql += ",tb1.J104411 as tb1_J104411"
        strsql += ",tb1.J104412 as tb1_J104412"
        strsql += ",tb1.J104413 as tb1_J104413"
        strsql += ",tb1.J104414 as tb1_J104414"
        strsql += ",tb1.J104415 as tb1_J104415"
        strsql += ",tb1.J104501 as tb1_J104501"
        strsql += ",tb1.J104502 as tb1_J104502"
        strsql += ",tb1.J104503 as tb1_J104503"
        strsql += ",tb1.J104504 as tb1_J104504"
        strsql += ",tb1.J104505 as tb1_J104505"
        strsql += ",tb1.J104506 as tb1_J104506"
        strsql += ",tb1.J104507 as tb1_J104507"
        strsql += ",tb1.J104508 as tb1_J104508"
        strsql += ",tb1.J104509 as tb1_J104509"
        strsql += ",tb1.J104510 as tb1_J104510"
        strsql += ",tb1.J104511 as tb1_J104511"
        strsql += ",tb1.J104512 as tb1_J104512"
        strsql += ",tb1.J104513 as tb1_J104513"
        strsql += ",tb1.J104514 as tb1_J104514"
        strsql += ",tb1.J104515 as tb1_J104515"

        strsql += " from JISY07001 as tb1"
        ' The year, prefecture and gikbn1 insurer filter is identical to the one in J06003更11, so
        ' gikbn1 = 0 targets InsurerNumber alone and gikbn1 = 1 targets insurers with SEL = 1 in
        ' 保険者マスタ.
        strsql += "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        strsql += "  and  tb1.TCD = " & " " & PrefectureNumber.ToString
        strsql += "  and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " &
                        "  " & gikbn1.ToString & " = 0)" & " or ( " &
                        "(select SEL from 保険者マスタ where " &
                        " TCD = tb1.TCD " &
                        " and  HCD = tb1.HCD) " &
                        " = 1  and  " & " " & gikbn1.ToString & "= 1))"
        ' Only DIV 2 rows are reset. "02" is concatenated as an unquoted numeric literal.
        strsql += "  and  tb1.DIV = " & "02" & " "

        Try
            rs_JISY07001 = _database.ExecuteSql2(strsql)

            ' With no DIV 2 rows nothing is updated and True is still returned.
            If rs_JISY07001.HasRows Then

                While rs_JISY07001.Read

                    ' The 75 text columns (J100101–J100415 and J104001–J104015) are set to empty
                    ' strings. The 45 numeric columns (J104101–J104515 in the 41, 44 and 45
                    ' groups) are set to 0.
                    Dim strsql3 As String = "UPDATE JISY07001 SET "

                    strsql3 += " J100101 = ''"
                    strsql3 += ",J100102 = ''"
                    strsql3 += ",J100103 = ''"
                    strsql3 += ",J100104 = ''"
                    strsql3 += ",J100105 = ''"
                    strsql3 += ",J100106 = ''"
                    strsql3 += ",J100107 = ''"
                    strsql3 += ",J100108 = ''"
                    strsql3 += ",J100109 = ''"
                    strsql3 += ",J100110 = ''"
                    strsql3 += ",J100111 = ''"
                    strsql3 += ",J100112 = ''"
                    strsql3 += ",J100113 = ''"
                    strsql3 += ",J100114 = ''"
                    strsql3 += ",J100115 = ''"
                    strsql3 += ",J100201 = ''"
                    strsql3 += ",J100202 = ''"
                    strsql3 += ",J100203 = ''"
                    strsql3 += ",J100204 = ''"
                    strsql3 += ",J100205 = ''"
                    strsql3 += ",J100206 = ''"
                    strsql3 += ",J100207 = ''"
                    strsql3 += ",J100208 = ''"
                    strsql3 += ",J100209 = ''"
                    strsql3 += ",J100210 = ''"
                    strsql3 += ",J100211 = ''"
                    strsql3 += ",J100212 = ''"
                    strsql3 += ",J100213 = ''"
                    strsql3 += ",J100214 = ''"
                    strsql3 += ",J100215 = ''"
                    strsql3 += ",J100301 = ''"
                    strsql3 += ",J100302 = ''"
                    strsql3 += ",J100303 = ''"
                    strsql3 += ",J100304 = ''"
                    strsql3 += ",J100305 = ''"
                    strsql3 += ",J100306 = ''"
                    strsql3 += ",J100307 = ''"
                    strsql3 += ",J100308 = ''"
                    strsql3 += ",J100309 = ''"
                    strsql3 += ",J100310 = ''"
                    strsql3 += ",J100311 = ''"
                    strsql3 += ",J100312 = ''"
                    strsql3 += ",J100313 = ''"
                    strsql3 += ",J100314 = ''"
                    strsql3 += ",J100315 = ''"
                    strsql3 += ",J100401 = ''"
                    strsql3 += ",J100402 = ''"
                    strsql3 += ",J100403 = ''"
                    strsql3 += ",J100404 = ''"
                    strsql3 += ",J100405 = ''"
                    strsql3 += ",J100406 = ''"
                    strsql3 += ",J100407 = ''"
                    strsql3 += ",J100408 = ''"
                    strsql3 += ",J100409 = ''"
                    strsql3 += ",J100410 = ''"
                    strsql3 += ",J100411 = ''"
                    strsql3 += ",J100412 = ''"
                    strsql3 += ",J100413 = ''"
                    strsql3 += ",J100414 = ''"
                    strsql3 += ",J100415 = ''"
                    strsql3 += ",J104001 = ''"
                    strsql3 += ",J104002 = ''"
                    strsql3 += ",J104003 = ''"
                    strsql3 += ",J104004 = ''"
                    strsql3 += ",J104005 = ''"
                    strsql3 += ",J104006 = ''"
                    strsql3 += ",J104007 = ''"
                    strsql3 += ",J104008 = ''"
                    strsql3 += ",J104009 = ''"
                    strsql3 += ",J104010 = ''"
                    strsql3 += ",J104011 = ''"
                    strsql3 += ",J104012 = ''"
                    strsql3 += ",J104013 = ''"
                    strsql3 += ",J104014 = ''"
                    strsql3 += ",J104015 = ''"

                    ' Appending the integer 0 with "&" yields the text "0", so the numeric columns
                    ' receive an unquoted zero.
                    strsql3 += ",J104101 =  " & 0
                    strsql3 += ",J104102 =  " & 0
                    strsql3 += ",J104103 =  " & 0
                    strsql3 += ",J104104 =  " & 0
                    strsql3 += ",J104105 =  " & 0
                    strsql3 += ",J104106 =  " & 0
                    strsql3 += ",J104107 =  " & 0
                    strsql3 += ",J104108 =  " & 0
                    strsql3 += ",J104109 =  " & 0
                    strsql3 += ",J104110 =  " & 0
                    strsql3 += ",J104111 =  " & 0
                    strsql3 += ",J104112 =  " & 0
                    strsql3 += ",J104113 =  " & 0
                    strsql3 += ",J104114 =  " & 0
                    strsql3 += ",J104115 =  " & 0
                    strsql3 += ",J104401 =  " & 0
                    strsql3 += ",J104402 =  " & 0
                    strsql3 += ",J104403 =  " & 0
                    strsql3 += ",J104404 =  " & 0
                    strsql3 += ",J104405 =  " & 0
                    strsql3 += ",J104406 =  " & 0
                    strsql3 += ",J104407 =  " & 0
                    strsql3 += ",J104408 =  " & 0
                    strsql3 += ",J104409 =  " & 0
                    strsql3 += ",J104410 =  " & 0
                    strsql3 += ",J104411 =  " & 0
                    strsql3 += ",J104412 =  " & 0
                    strsql3 += ",J104413 =  " & 0
                    strsql3 += ",J104414 =  " & 0
                    strsql3 += ",J104415 =  " & 0
                    strsql3 += ",J104501 =  " & 0
                    strsql3 += ",J104502 =  " & 0
                    strsql3 += ",J104503 =  " & 0
                    strsql3 += ",J104504 =  " & 0
                    strsql3 += ",J104505 =  " & 0
                    strsql3 += ",J104506 =  " & 0
                    strsql3 += ",J104507 =  " & 0
                    strsql3 += ",J104508 =  " & 0
                    strsql3 += ",J104509 =  " & 0
                    strsql3 += ",J104510 =  " & 0
                    strsql3 += ",J104511 =  " & 0
                    strsql3 += ",J104512 =  " & 0
                    strsql3 += ",J104513 =  " & 0
                    strsql3 += ",J104514 =  " & 0
                    strsql3 += ",J104515 =  " & 0

                    ' The update targets rows by the PKSEQ value read from the current reader row,
                    ' inserted unquoted.
                    strsql3 += " where PKSEQ = " & rs_JISY07001("tb1_PKSEQ") & ";"

                    ' One UPDATE is executed per selected row, in reader order.
                    _database.ExecuteSql(strsql3)

                End While

            End If

            ' Set only once all updates have run. Exit Function leaves through the Finally block.
            J06003更12 = True

            Exit Function

        Catch ex As Exception
            ' Failures are rethrown with the method name prefixed and the original as inner
            ' exception.
            Throw New Exception("J06003更12 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every exit path once ExecuteSql2 has returned.
            If rs_JISY07001 IsNot Nothing Then rs_JISY07001.Dispose()
        End Try

    End Function

End Class
