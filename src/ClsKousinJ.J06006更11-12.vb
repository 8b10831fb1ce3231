' Two routines that rebuild report data for the fiscal year, prefecture and insurer held by the
' class (FiscalYear, PrefectureNumber, InsurerNumber). J06006更11 empties JISY07WK and refills it
' from JISY08F11B rows that pass its filters, deriving one value from each row plus its partner
' row at DIV+30. J06006更12 finds the matching JISY07001B rows and resets each one by PKSEQ,
' blanking text columns and zeroing numeric ones. Both build their SQL by string concatenation,
' read through an ODBC reader while issuing one statement per row, and share the same gikbn1 rule
' for choosing which insurers are covered.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '11_事業概況
    Function J06006更11(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it whether the query succeeds
        ' or fails.
        Dim DATAREADER1 As OdbcDataReader = Nothing
        ' The result stays False until every row has been written; on any failure inside the Try
        ' the function throws rather than returning False.
        J06006更11 = False

        '11_事業概況Iより削除
        _database.ExecuteSql("Delete From JISY07WK")

        ' JISY07WK was emptied just above, so after each call it holds only the rows inserted
        ' below. That delete runs before the Try, so an error there reaches the caller without the
        ' function-name prefix.
        Dim SQLSTR As String = "select "
        SQLSTR += " tb1.NENDO as tb1_NENDO"
        SQLSTR += ",tb1.TUKI as tb1_TUKI"
        SQLSTR += ",tb1.TCD as tb1_TCD"
        SQLSTR += ",tb1.HCD as tb1_HCD"
        SQLSTR += ",tb1.DIV as tb1_DIV"
        SQLSTR += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTR += ",tb1.J0001 as tb1_J0001"
        SQLSTR += ",tb1.J0002 as tb1_J0002"
        SQLSTR += ",tb1.J0003 as tb1_J0003"
        SQLSTR += ",tb1.J0004 as tb1_J0004"
        SQLSTR += ",tb1.J0010 as tb1_J0010"
        SQLSTR += ",tb1.J0011 as tb1_J0011"
        SQLSTR += ",tb1.J0014 as tb1_J0014"
        SQLSTR += ",tb1.J0017 as tb1_J0017"
        SQLSTR += " from JISY08F11B as tb1"
        ' FiscalYear is quoted as text, while TCD and HCD are compared as unquoted numbers.
        SQLSTR += "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLSTR += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 chooses the insurers. With gikbn1 = 0 the first branch reads "HCD = InsurerNumber
        ' and 0 = 0", so only the current insurer matches, and the second branch ends in "0 = 1"
        ' and is false. With gikbn1 = 1 the first branch is false and a row matches when its
        ' insurer's 保険者マスタ SEL is 1. Any other value matches no rows.
        SQLSTR += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SQLSTR += " and   " & gikbn1.ToString & " = 0)"
        ' The scalar subquery looks up one master row per TCD/HCD. If there is none, the
        ' comparison is null and the row is excluded.
        SQLSTR += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        SQLSTR += " and  HCD = tb1.HCD) "
        SQLSTR += " = 1 "
        SQLSTR += " and   " & gikbn1.ToString & "= 1))"
        ' Rows with an empty J0010 are skipped, because J0010 is copied into J0040 below.
        SQLSTR += " and  tb1.J0010<>'' "
        ' The numeric literal 001 is simply 1, so HCD must be 1 to 299 and DIV 1 to 30. Rows with
        ' DIV 31 to 60 are read only as partners of these rows.
        SQLSTR += " and  tb1.HCD between 001 and 299 "
        SQLSTR += " and  tb1.DIV between 01 and 30 "
        ' A row is kept if its own J0011 is nonzero or its partner row (same year, prefecture and
        ' insurer, DIV + 30) has a nonzero J0011. For example, a DIV 5 row with J0011 = 0 is still
        ' kept when the DIV 35 row has J0011 = 12. With no partner row the subquery is null, so
        ' only the row's own J0011 can keep it.
        SQLSTR += " and  (tb1.J0011<>0 "
        SQLSTR += " or  ( (select J0011 from JISY08F11B where  NENDO = tb1.NENDO "
        SQLSTR += " and  TCD = tb1.TCD "
        SQLSTR += " and  HCD = tb1.HCD "
        SQLSTR += " and  DIV = tb1.DIV+30) "
        SQLSTR += " <>0)) "

        Try
            DATAREADER1 = _database.ExecuteSql2(SQLSTR)

            Dim SQLSTR1 As String
            ' The loop calls Read before each row and stops when it returns False, so every
            ' selected row gets exactly one INSERT.
            If DATAREADER1.HasRows = True Then
                Do Until DATAREADER1.Read = False
                    '11_事業概況Iへデータ作成
                    'INSERT文
                    SQLSTR1 = "insert into JISY07WK("
                    ' The column list and the values below must stay in the same order, 15 of
                    ' each. J0040 takes J0010, J0041 takes the computed difference, J0044 takes
                    ' J0017, and J0042 and J0045 are fixed at 0.
                    SQLSTR1 += "  NENDO"
                    SQLSTR1 += " ,TUKI"
                    SQLSTR1 += " ,TCD"
                    SQLSTR1 += " ,HCD"
                    SQLSTR1 += " ,DIV"
                    SQLSTR1 += " ,CHKKEY"
                    SQLSTR1 += " ,J0001"
                    SQLSTR1 += " ,J0002"
                    SQLSTR1 += " ,J0003"
                    SQLSTR1 += " ,J0004"
                    SQLSTR1 += " ,J0040"
                    SQLSTR1 += " ,J0041"
                    SQLSTR1 += " ,J0042"
                    SQLSTR1 += " ,J0044"
                    SQLSTR1 += " ,J0045"
                    SQLSTR1 += ")"
                    SQLSTR1 += " values("
                    ' Single quotes are doubled so that text values stay valid SQL literals.
                    SQLSTR1 += " '" & DATAREADER1("tb1_NENDO").ToString.Replace("'", "''") & "'"
                    ' A null TUKI is written as SQL null instead of an empty quoted string.
                    SQLSTR1 += "," + IIf(IsDBNull(DATAREADER1("tb1_TUKI")) = True, "null", "'" & DATAREADER1("tb1_TUKI").ToString.Replace("'", "''") & "'")
                    ' TCD, HCD and DIV are inserted unquoted as numbers.
                    SQLSTR1 += "," & DATAREADER1("tb1_TCD").ToString
                    SQLSTR1 += "," & DATAREADER1("tb1_HCD").ToString
                    SQLSTR1 += "," & DATAREADER1("tb1_DIV").ToString
                    ' CHKKEY and J0001–J0004 are copied through as quoted text.
                    SQLSTR1 += ",'" & DATAREADER1("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    SQLSTR1 += ",'" & DATAREADER1("tb1_J0001").ToString.Replace("'", "''") & "'"
                    SQLSTR1 += ",'" & DATAREADER1("tb1_J0002").ToString.Replace("'", "''") & "'"
                    SQLSTR1 += ",'" & DATAREADER1("tb1_J0003").ToString.Replace("'", "''") & "'"
                    SQLSTR1 += ",'" & DATAREADER1("tb1_J0004").ToString.Replace("'", "''") & "'"
                    SQLSTR1 += ",'" & DATAREADER1("tb1_J0010").ToString.Replace("'", "''") & "'"
                    ' J0041 = (J0011 − J0014) of this row plus Refer2's value for the expression
                    ' "J0011-J0014" on the partner row. Because + binds tighter than &, the DIV
                    ' part of that condition becomes DIV + 30 before concatenation, so DIV 5 looks
                    ' up DIV 35. For example, 100 − 30 on the row and 20 − 5 on the partner gives
                    ' 70 + 15 = 85. The subtraction and addition are late-bound operations on the
                    ' reader's Object values.
                    SQLSTR1 += "," & (DATAREADER1("tb1_J0011") - DATAREADER1("tb1_J0014") + Refer2("JISY08F11B", "J0011-J0014", "NENDO = " & "'" & DATAREADER1("tb1_NENDO").ToString.Replace("'", "''") & "'" & " And " & "TCD" & " = " & DATAREADER1("tb1_TCD") & " And " & "HCD" & " = " & DATAREADER1("tb1_HCD") & " And " & "DIV" & " = " & DATAREADER1("tb1_DIV") + 30, "")).ToString
                    ' This 0 fills J0042.
                    SQLSTR1 += ",0"
                    ' J0017 goes unquoted into J0044.
                    SQLSTR1 += "," & DATAREADER1("tb1_J0017").ToString
                    ' This 0 fills J0045.
                    SQLSTR1 += ",0"
                    SQLSTR1 += ");"

                    '実行
                    _database.ExecuteSql(SQLSTR1)

                Loop

            End If

            ' Reached also when the query returns no rows, leaving JISY07WK empty and the result
            ' True.
            J06006更11 = True

        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception for diagnosis.
            Throw New Exception("J06006更11 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader even when an INSERT fails partway, after
            ' some rows have already been written.
            If DATAREADER1 IsNot Nothing Then
                DATAREADER1.Dispose()
            End If
        End Try

    End Function

    '12_事業概況Ⅱ
    Function J06006更12(ByVal gikbn1 As Integer) As Boolean

        ' Same reader lifetime and result pattern as J06006更11. The result is True only after
        ' every selected row has been updated.
        Dim DATAREADER1 As OdbcDataReader = Nothing
        J06006更12 = False

        Dim SQLSTR As String = "select "
        ' PKSEQ is the key that each UPDATE below targets.
        SQLSTR += " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR += ",tb1.NENDO as tb1_NENDO"
        SQLSTR += ",tb1.TUKI as tb1_TUKI"
        SQLSTR += ",tb1.TCD as tb1_TCD"
        SQLSTR += ",tb1.HCD as tb1_HCD"
        SQLSTR += ",tb1.DIV as tb1_DIV"
        SQLSTR += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTR += ",tb1.J100101 as tb1_J100101"
        SQLSTR += ",tb1.J100102 as tb1_J100102"
        SQLSTR += ",tb1.J100103 as tb1_J100103"
        SQLSTR += ",tb1.J100104 as tb1_J100104"
        SQLSTR += ",tb1.J100105 as tb1_J100105"
        SQLSTR += ",tb1.J100106 as tb1_J100106"
        SQLSTR += ",tb1.J100107 as tb1_J100107"
        SQLSTR += ",tb1.J100108 as tb1_J100108"
        SQLSTR += ",tb1.J100109 as tb1_J100109"
        SQLSTR += ",tb1.J100110 as tb1_J100110"
        SQLSTR += ",tb1.J100111 as tb1_J100111"
        SQLSTR += ",tb1.J100112 as tb1_J100112"
        SQLSTR += ",tb1.J100113 as tb1_J100113"
        SQLSTR += ",tb1.J100114 as tb1_J100114"
        SQLSTR += ",tb1.J100115 as tb1_J100115"
        SQLSTR += ",tb1.J100201 as tb1_J100201"
        SQLSTR += ",tb1.J100202 as tb1_J100202"
        SQLSTR += ",tb1.J100203 as tb1_J100203"
        SQLSTR += ",tb1.J100204 as tb1_J100204"
        SQLSTR += ",tb1.J100205 as tb1_J100205"
        SQLSTR += ",tb1.J100206 as tb1_J100206"
        SQLSTR += ",tb1.J100207 as tb1_J100207"
        SQLSTR += ",tb1.J100208 as tb1_J100208"
        SQLSTR += ",tb1.J100209 as tb1_J100209"
        SQLSTR += ",tb1.J100210 as tb1_J100210"
        SQLSTR += ",tb1.J100211 as tb1_J100211"
        SQLSTR += ",tb1.J100212 as tb1_J100212"
        SQLSTR += ",tb1.J100213 as tb1_J100213"
        SQLSTR += ",tb1.J100214 as tb1_J100214"
        SQLSTR += ",tb1.J100215 as tb1_J100215"
        SQLSTR += ",tb1.J100301 as tb1_J100301"
        SQLSTR += ",tb1.J100302 as tb1_J100302"
        SQLSTR += ",tb1.J100303 as tb1_J100303"
        SQLSTR += ",tb1.J100304 as tb1_J100304"
        SQLSTR += ",tb1.J100305 as tb1_J100305"
        SQLSTR += ",tb1.J100306 as tb1_J100306"
        SQLSTR += ",tb1.J100307 as tb1_J100307"
        SQLSTR += ",tb1.J100308 as tb1_J100308"
        SQLSTR += ",tb1.J100309 as tb1_J100309"
        SQLSTR += ",tb1.J100310 as tb1_J100310"
        SQLSTR += ",tb1.J100311 as tb1_J100311"
        SQLSTR += ",tb1.J100312 as tb1_J100312"
        SQLSTR += ",tb1.J100313 as tb1_J100313"
        SQLSTR += ",tb1.J100314 as tb1_J100314"
        SQLSTR += ",tb1.J100315 as tb1_J100315"
        SQLSTR += ",tb1.J100401 as tb1_J100401"
        SQLSTR += ",tb1.J100402 as tb1_J100402"
        SQLSTR += ",tb1.J100403 as tb1_J100403"
        SQLSTR += ",tb1.J100404 as tb1_J100404"
        SQLSTR += ",tb1.J100405 as tb1_J100405"
        SQLSTR += ",tb1.J100406 as tb1_J100406"
        SQLSTR += ",tb1.J100407 as tb1_J100407"
        SQLSTR += ",tb1.J100408 as tb1_J100408"
        SQLSTR += ",tb1.J100409 as tb1_J100409"
        SQLSTR += ",tb1.J100410 as tb1_J100410"
        SQLSTR += ",tb1.J100411 as tb1_J100411"
        SQLSTR += ",tb1.J100412 as tb1_J100412"
        SQLSTR += ",tb1.J100413 as tb1_J100413"
        SQLSTR += ",tb1.J100414 as tb1_J100414"
        SQLSTR += ",tb1.J100415 as tb1_J100415"
        SQLSTR += ",tb1.J104001 as tb1_J104001"
        SQLSTR += ",tb1.J104002 as tb1_J104002"
        SQLSTR += ",tb1.J104003 as tb1_J104003"
        SQLSTR += ",tb1.J104004 as tb1_J104004"
        SQLSTR += ",tb1.J104005 as tb1_J104005"
        SQLSTR += ",tb1.J104006 as tb1_J104006"
        SQLSTR += ",tb1.J104007 as tb1_J104007"
        SQLSTR += ",tb1.J104008 as tb1_J104008"
        SQLSTR += ",tb1.J104009 as tb1_J104009"
        SQLSTR += ",tb1.J104010 as tb1_J104010"
        SQLSTR += ",tb1.J104011 as tb1_J104011"
        SQLSTR += ",tb1.J104012 as tb1_J104012"
        SQLSTR += ",tb1.J104013 as tb1_J104013"
        SQLSTR += ",tb1.J104014 as tb1_J104014"
        SQLSTR += ",tb1.J104015 as tb1_J104015"
        SQLSTR += ",tb1.J104101 as tb1_J104101"
        SQLSTR += ",tb1.J104102 as tb1_J104102"
        SQLSTR += ",tb1.J104103 as tb1_J104103"
        SQLSTR += ",tb1.J104104 as tb1_J104104"
        SQLSTR += ",tb1.J104105 as tb1_J104105"
        SQLSTR += ",tb1.J104106 as tb1_J104106"
        SQLSTR += ",tb1.J104107 as tb1_J104107"
        SQLSTR += ",tb1.J104108 as tb1_J104108"
        SQLSTR += ",tb1.J104109 as tb1_J104109"
        SQLSTR += ",tb1.J104110 as tb1_J104110"
        SQLSTR += ",tb1.J104111 as tb1_J104111"
        SQLSTR += ",tb1.J104112 as tb1_J104112"
        SQLSTR += ",tb1.J104113 as tb1_J104113"
        SQLSTR += ",tb1.J104114 as tb1_J104114"
        SQLSTR += ",tb1.J104115 as tb1_J104115"
        SQLSTR += ",tb1.J104401 as tb1_J104401"
        SQLSTR += ",tb1.J104402 as tb1_J104402"
        SQLSTR += ",tb1.J104403 as tb1_J104403"
        SQLSTR += ",tb1.J104404 as tb1_J104404"
        SQLSTR += ",tb1.J104405 as tb1_J104405"
        SQLSTR += ",tb1.J104406 as tb1_J104406"
        SQLSTR += ",tb1.J104407 as tb1_J104407"
        SQLSTR += ",tb1.J104408 as tb1_J104408"
        SQLSTR += ",tb1.J104409 as tb1_J104409"
        SQLSTR += ",tb1.J104410 as tb1_J104410"
        SQLSTR += ",tb1.J104411 as tb1_J104411"
        SQLSTR += ",tb1.J104412 as tb1_J104412"
        SQLSTR += ",tb1.J104413 as tb1_J104413"
        SQLSTR += ",tb1.J104414 as tb1_J104414"
        SQLSTR += ",tb1.J104415 as tb1_J104415"
        SQLSTR += ",tb1.J104501 as tb1_J104501"
        SQLSTR += ",tb1.J104502 as tb1_J104502"
        SQLSTR += ",tb1.J104503 as tb1_J104503"
        SQLSTR += ",tb1.J104504 as tb1_J104504"
        SQLSTR += ",tb1.J104505 as tb1_J104505"
        SQLSTR += ",tb1.J104506 as tb1_J104506"
        SQLSTR += ",tb1.J104507 as tb1_J104507"
        SQLSTR += ",tb1.J104508 as tb1_J104508"
        SQLSTR += ",tb1.J104509 as tb1_J104509"
        SQLSTR += ",tb1.J104510 as tb1_J104510"
        SQLSTR += ",tb1.J104511 as tb1_J104511"
        SQLSTR += ",tb1.J104512 as tb1_J104512"
        SQLSTR += ",tb1.J104513 as tb1_J104513"
        SQLSTR += ",tb1.J104514 as tb1_J104514"
        SQLSTR += ",tb1.J104515 as tb1_J104515"
        SQLSTR += " from JISY07001B as tb1"
        ' This uses the same year, prefecture and gikbn1 insurer rule as J06006更11, but without
        ' the J0010, HCD, DIV or J0011 conditions, so every JISY07001B row for the selection is
        ' reset.
        SQLSTR += "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLSTR += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        SQLSTR += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SQLSTR += " and   " & gikbn1.ToString & " = 0)"
        SQLSTR += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        SQLSTR += " and  HCD = tb1.HCD) "
        SQLSTR += " = 1 "
        SQLSTR += " and   " & gikbn1.ToString & "= 1)) "

        Try
            DATAREADER1 = _database.ExecuteSql2(SQLSTR)

            Dim SQLSTR1 As String
            ' No rows means no updates; the function still returns True.
            If DATAREADER1.HasRows = True Then
                Do Until DATAREADER1.Read = False
                    ' One UPDATE is issued per row that was read, and each one is limited to that
                    ' row by PKSEQ.
                    SQLSTR1 = "UPDATE" & " JISY07001B SET "
                    '---最新の様式に合わせてすべて初期化 2023/09/21
                    SQLSTR1 += " J100101 = ''"
                    ' Five groups of 15 columns (J1001xx, J1002xx, J1003xx, J1004xx and J1040xx),
                    ' 75 in all, are set to empty text.
                    SQLSTR1 += ",J100102 = ''"
                    SQLSTR1 += ",J100103 = ''"
                    SQLSTR1 += ",J100104 = ''"
                    SQLSTR1 += ",J100105 = ''"
                    SQLSTR1 += ",J100106 = ''"
                    SQLSTR1 += ",J100107 = ''"
                    SQLSTR1 += ",J100108 = ''"
                    SQLSTR1 += ",J100109 = ''"
                    SQLSTR1 += ",J100110 = ''"
                    SQLSTR1 += ",J100111 = ''"
                    SQLSTR1 += ",J100112 = ''"
                    SQLSTR1 += ",J100113 = ''"
                    SQLSTR1 += ",J100114 = ''"
                    SQLSTR1 += ",J100115 = ''"
                    SQLSTR1 += ",J100201 = ''"
                    SQLSTR1 += ",J100202 = ''"
                    SQLSTR1 += ",J100203 = ''"
                    SQLSTR1 += ",J100204 = ''"
                    SQLSTR1 += ",J100205 = ''"
                    SQLSTR1 += ",J100206 = ''"
                    SQLSTR1 += ",J100207 = ''"
                    SQLSTR1 += ",J100208 = ''"
                    SQLSTR1 += ",J100209 = ''"
                    SQLSTR1 += ",J100210 = ''"
                    SQLSTR1 += ",J100211 = ''"
                    SQLSTR1 += ",J100212 = ''"
                    SQLSTR1 += ",J100213 = ''"
                    SQLSTR1 += ",J100214 = ''"
                    SQLSTR1 += ",J100215 = ''"
                    SQLSTR1 += ",J100301 = ''"
                    SQLSTR1 += ",J100302 = ''"
                    SQLSTR1 += ",J100303 = ''"
                    SQLSTR1 += ",J100304 = ''"
                    SQLSTR1 += ",J100305 = ''"
                    SQLSTR1 += ",J100306 = ''"
                    SQLSTR1 += ",J100307 = ''"
                    SQLSTR1 += ",J100308 = ''"
                    SQLSTR1 += ",J100309 = ''"
                    SQLSTR1 += ",J100310 = ''"
                    SQLSTR1 += ",J100311 = ''"
                    SQLSTR1 += ",J100312 = ''"
                    SQLSTR1 += ",J100313 = ''"
                    SQLSTR1 += ",J100314 = ''"
                    SQLSTR1 += ",J100315 = ''"
                    SQLSTR1 += ",J100401 = ''"
                    SQLSTR1 += ",J100402 = ''"
                    SQLSTR1 += ",J100403 = ''"
                    SQLSTR1 += ",J100404 = ''"
                    SQLSTR1 += ",J100405 = ''"
                    SQLSTR1 += ",J100406 = ''"
                    SQLSTR1 += ",J100407 = ''"
                    SQLSTR1 += ",J100408 = ''"
                    SQLSTR1 += ",J100409 = ''"
                    SQLSTR1 += ",J100410 = ''"
                    SQLSTR1 += ",J100411 = ''"
                    SQLSTR1 += ",J100412 = ''"
                    SQLSTR1 += ",J100413 = ''"
                    SQLSTR1 += ",J100414 = ''"
                    SQLSTR1 += ",J100415 = ''"
                    SQLSTR1 += ",J104001 = ''"
                    SQLSTR1 += ",J104002 = ''"
                    SQLSTR1 += ",J104003 = ''"
                    SQLSTR1 += ",J104004 = ''"
                    SQLSTR1 += ",J104005 = ''"
                    SQLSTR1 += ",J104006 = ''"
                    SQLSTR1 += ",J104007 = ''"
                    SQLSTR1 += ",J104008 = ''"
                    SQLSTR1 += ",J104009 = ''"
                    SQLSTR1 += ",J104010 = ''"
                    SQLSTR1 += ",J104011 = ''"
                    SQLSTR1 += ",J104012 = ''"
                    SQLSTR1 += ",J104013 = ''"
                    SQLSTR1 += ",J104014 = ''"
                    SQLSTR1 += ",J104015 = ''"
                    ' The remaining three groups (J1041xx, J1044xx and J1045xx), 45 columns, are
                    ' set to 0. The & 0 appends the digit 0 to the SQL text.
                    SQLSTR1 += ",J104101 =  " & 0
                    SQLSTR1 += ",J104102 =  " & 0
                    SQLSTR1 += ",J104103 =  " & 0
                    SQLSTR1 += ",J104104 =  " & 0
                    SQLSTR1 += ",J104105 =  " & 0
                    SQLSTR1 += ",J104106 =  " & 0
                    SQLSTR1 += ",J104107 =  " & 0
                    SQLSTR1 += ",J104108 =  " & 0
                    SQLSTR1 += ",J104109 =  " & 0
                    SQLSTR1 += ",J104110 =  " & 0
                    SQLSTR1 += ",J104111 =  " & 0
                    SQLSTR1 += ",J104112 =  " & 0
                    SQLSTR1 += ",J104113 =  " & 0
                    SQLSTR1 += ",J104114 =  " & 0
                    SQLSTR1 += ",J104115 =  " & 0
                    SQLSTR1 += ",J104401 =  " & 0
                    SQLSTR1 += ",J104402 =  " & 0
                    SQLSTR1 += ",J104403 =  " & 0
                    SQLSTR1 += ",J104404 =  " & 0
                    SQLSTR1 += ",J104405 =  " & 0
                    SQLSTR1 += ",J104406 =  " & 0
                    SQLSTR1 += ",J104407 =  " & 0
                    SQLSTR1 += ",J104408 =  " & 0
                    SQLSTR1 += ",J104409 =  " & 0
                    SQLSTR1 += ",J104410 =  " & 0
                    SQLSTR1 += ",J104411 =  " & 0
                    SQLSTR1 += ",J104412 =  " & 0
                    SQLSTR1 += ",J104413 =  " & 0
                    SQLSTR1 += ",J104414 =  " & 0
                    SQLSTR1 += ",J104415 =  " & 0
                    SQLSTR1 += ",J104501 =  " & 0
                    SQLSTR1 += ",J104502 =  " & 0
                    SQLSTR1 += ",J104503 =  " & 0
                    SQLSTR1 += ",J104504 =  " & 0
                    SQLSTR1 += ",J104505 =  " & 0
                    SQLSTR1 += ",J104506 =  " & 0
                    SQLSTR1 += ",J104507 =  " & 0
                    SQLSTR1 += ",J104508 =  " & 0
                    SQLSTR1 += ",J104509 =  " & 0
                    SQLSTR1 += ",J104510 =  " & 0
                    SQLSTR1 += ",J104511 =  " & 0
                    SQLSTR1 += ",J104512 =  " & 0
                    SQLSTR1 += ",J104513 =  " & 0
                    SQLSTR1 += ",J104514 =  " & 0
                    SQLSTR1 += ",J104515 =  " & 0
                    ' PKSEQ is appended unquoted, so the key is compared as a number.
                    SQLSTR1 += " where PKSEQ = " & DATAREADER1("tb1_PKSEQ") & ";"
                    '実行
                    _database.ExecuteSql(SQLSTR1)

                Loop

            End If

            ' This is the only point where True is set, after all the updates have run.
            J06006更12 = True

        Catch ex As Exception
            ' As in J06006更11, the error is wrapped with the function name and the original is
            ' kept as the inner exception.
            Throw New Exception("J06006更12 " & ex.Message, ex)
        Finally
            ' The reader is disposed in every case, including when an UPDATE fails partway and
            ' some rows have already been reset.
            If DATAREADER1 IsNot Nothing Then
                DATAREADER1.Dispose()
            End If
        End Try

    End Function
End Class
