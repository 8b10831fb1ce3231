' Clears and then refills the nine numbered slot columns of DIV 02 rows in JISY07021 for one
' fiscal year and prefecture. J06021Z更22 blanks the text slots and zeroes the numeric slots of
' each matching row. J06021Z更23 copies values from JISY07WK rows with DIV 10 to 18 into the slot
' that DIV picks. Both select rows with the same filter, driven by gikbn1 and the class values
' FiscalYear, PrefectureNumber and InsurerNumber, read them through a data reader and send one
' UPDATE per row keyed on PKSEQ. Called in that order, a slot with no JISY07WK row is left blank
' or zero.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears every slot of the selected rows. Columns J2001, J2002, J2003, J2004 and J2040 with
    ''' suffixes 01 to 09 become empty strings, and J2041, J2044 and J2045 become 0. Returns True
    ''' once every row has been updated; any failure is rethrown with the method name in front of
    ''' the message.
    ''' </summary>
    Function J06021Z更22(gikbn1 As Integer) As Boolean

        'SQL文
        Dim sql As String
        Dim reader As Odbc.OdbcDataReader = Nothing
        '戻り値
        J06021Z更22 = False
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J200101 as tb1_J200101"
        sql &= ",tb1.J200102 as tb1_J200102"
        sql &= ",tb1.J200103 as tb1_J200103"
        sql &= ",tb1.J200104 as tb1_J200104"
        sql &= ",tb1.J200105 as tb1_J200105"
        sql &= ",tb1.J200106 as tb1_J200106"
        sql &= ",tb1.J200107 as tb1_J200107"
        sql &= ",tb1.J200108 as tb1_J200108"
        sql &= ",tb1.J200109 as tb1_J200109"
        sql &= ",tb1.J200201 as tb1_J200201"
        sql &= ",tb1.J200202 as tb1_J200202"
        sql &= ",tb1.J200203 as tb1_J200203"
        sql &= ",tb1.J200204 as tb1_J200204"
        sql &= ",tb1.J200205 as tb1_J200205"
        sql &= ",tb1.J200206 as tb1_J200206"
        sql &= ",tb1.J200207 as tb1_J200207"
        sql &= ",tb1.J200208 as tb1_J200208"
        sql &= ",tb1.J200209 as tb1_J200209"
        sql &= ",tb1.J200301 as tb1_J200301"
        sql &= ",tb1.J200302 as tb1_J200302"
        sql &= ",tb1.J200303 as tb1_J200303"
        sql &= ",tb1.J200304 as tb1_J200304"
        sql &= ",tb1.J200305 as tb1_J200305"
        sql &= ",tb1.J200306 as tb1_J200306"
        sql &= ",tb1.J200307 as tb1_J200307"
        sql &= ",tb1.J200308 as tb1_J200308"
        sql &= ",tb1.J200309 as tb1_J200309"
        sql &= ",tb1.J200401 as tb1_J200401"
        sql &= ",tb1.J200402 as tb1_J200402"
        sql &= ",tb1.J200403 as tb1_J200403"
        sql &= ",tb1.J200404 as tb1_J200404"
        sql &= ",tb1.J200405 as tb1_J200405"
        sql &= ",tb1.J200406 as tb1_J200406"
        sql &= ",tb1.J200407 as tb1_J200407"
        sql &= ",tb1.J200408 as tb1_J200408"
        sql &= ",tb1.J200409 as tb1_J200409"
        sql &= ",tb1.J204001 as tb1_J204001"
        sql &= ",tb1.J204002 as tb1_J204002"
        sql &= ",tb1.J204003 as tb1_J204003"
        sql &= ",tb1.J204004 as tb1_J204004"
        sql &= ",tb1.J204005 as tb1_J204005"
        sql &= ",tb1.J204006 as tb1_J204006"
        sql &= ",tb1.J204007 as tb1_J204007"
        sql &= ",tb1.J204008 as tb1_J204008"
        sql &= ",tb1.J204009 as tb1_J204009"
        sql &= ",tb1.J204101 as tb1_J204101"
        sql &= ",tb1.J204102 as tb1_J204102"
        sql &= ",tb1.J204103 as tb1_J204103"
        sql &= ",tb1.J204104 as tb1_J204104"
        sql &= ",tb1.J204105 as tb1_J204105"
        sql &= ",tb1.J204106 as tb1_J204106"
        sql &= ",tb1.J204107 as tb1_J204107"
        sql &= ",tb1.J204108 as tb1_J204108"
        sql &= ",tb1.J204109 as tb1_J204109"
        sql &= ",tb1.J204401 as tb1_J204401"
        sql &= ",tb1.J204402 as tb1_J204402"
        sql &= ",tb1.J204403 as tb1_J204403"
        sql &= ",tb1.J204404 as tb1_J204404"
        sql &= ",tb1.J204405 as tb1_J204405"
        sql &= ",tb1.J204406 as tb1_J204406"
        sql &= ",tb1.J204407 as tb1_J204407"
        sql &= ",tb1.J204408 as tb1_J204408"
        sql &= ",tb1.J204409 as tb1_J204409"
        sql &= ",tb1.J204501 as tb1_J204501"
        sql &= ",tb1.J204502 as tb1_J204502"
        sql &= ",tb1.J204503 as tb1_J204503"
        sql &= ",tb1.J204504 as tb1_J204504"
        sql &= ",tb1.J204505 as tb1_J204505"
        sql &= ",tb1.J204506 as tb1_J204506"
        sql &= ",tb1.J204507 as tb1_J204507"
        sql &= ",tb1.J204508 as tb1_J204508"
        sql &= ",tb1.J204509 as tb1_J204509"
        sql &= " from JISY07021 as tb1"
        ' FiscalYear goes inside quotes as text, while PrefectureNumber and InsurerNumber go in as
        ' bare numbers.
        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sql &= " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 picks the scope. With 0, only the row of InsurerNumber matches. With 1, every
        ' insurer whose 保険者マスタ row for the same TCD and HCD has SEL = 1 matches. Any other value
        ' makes both branches false, so nothing is updated and True is still returned.
        sql &= " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0"
        ' An insurer with no 保険者マスタ row gives a null subquery result, which does not equal 1, so
        ' that insurer is left out even when gikbn1 is 1.
        sql &= ") or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 "
        sql &= " and   " & gikbn1.ToString & "= 1))"
        sql &= "  and " & " tb1.DIV = 02 "

        Try
            'SELECT文の場合はExecuteSql2を使う
            Dim dr As Object = _database.ExecuteSql2(sql)

            ' DirectCast raises InvalidCastException if ExecuteSql2 returns anything other than an
            ' ODBC reader; the Catch below wraps that error like any other.
            reader = DirectCast(dr, Odbc.OdbcDataReader)
            Dim wSql As String
            If reader.HasRows = True Then
                ' Loops while Read returns True, so each selected row is visited once. HasRows
                ' only decides whether the loop is entered at all.
                Do Until reader.Read <> True
                    wSql = "UPDATE JISY07021 SET "
                    ' Key columns are written back with their own values. Appending "" turns a
                    ' DBNull into an empty string, and doubling single quotes keeps the SQL text
                    ' literal intact.
                    wSql &= " NENDO = " & " '" & CStr(reader.Item("tb1_NENDO") & "").Replace("'", "''") & "'"
                    wSql &= ",TCD = " & " " & reader.Item("tb1_TCD")
                    wSql &= ",HCD = " & " " & reader.Item("tb1_HCD")
                    wSql &= ",DIV = " & " " & reader.Item("tb1_DIV")
                    wSql &= ",CHKKEY = " & " '" & CStr(reader.Item("tb1_CHKKEY") & "").Replace("'", "''") & "'"
                    ' Each text slot from 01 to 09 of these five groups is set to the empty
                    ' literal ''.
                    wSql &= ",J200101 = " & " ''"
                    wSql &= ",J200102 = " & " ''"
                    wSql &= ",J200103 = " & " ''"
                    wSql &= ",J200104 = " & " ''"
                    wSql &= ",J200105 = " & " ''"
                    wSql &= ",J200106 = " & " ''"
                    wSql &= ",J200107 = " & " ''"
                    wSql &= ",J200108 = " & " ''"
                    wSql &= ",J200109 = " & " ''"
                    wSql &= ",J200201 = " & " ''"
                    wSql &= ",J200202 = " & " ''"
                    wSql &= ",J200203 = " & " ''"
                    wSql &= ",J200204 = " & " ''"
                    wSql &= ",J200205 = " & " ''"
                    wSql &= ",J200206 = " & " ''"
                    wSql &= ",J200207 = " & " ''"
                    wSql &= ",J200208 = " & " ''"
                    wSql &= ",J200209 = " & " ''"
                    wSql &= ",J200301 = " & " ''"
                    wSql &= ",J200302 = " & " ''"
                    wSql &= ",J200303 = " & " ''"
                    wSql &= ",J200304 = " & " ''"
                    wSql &= ",J200305 = " & " ''"
                    wSql &= ",J200306 = " & " ''"
                    wSql &= ",J200307 = " & " ''"
                    wSql &= ",J200308 = " & " ''"
                    wSql &= ",J200309 = " & " ''"
                    wSql &= ",J200401 = " & " ''"
                    wSql &= ",J200402 = " & " ''"
                    wSql &= ",J200403 = " & " ''"
                    wSql &= ",J200404 = " & " ''"
                    wSql &= ",J200405 = " & " ''"
                    wSql &= ",J200406 = " & " ''"
                    wSql &= ",J200407 = " & " ''"
                    wSql &= ",J200408 = " & " ''"
                    wSql &= ",J200409 = " & " ''"
                    wSql &= ",J204001 = " & " ''"
                    wSql &= ",J204002 = " & " ''"
                    wSql &= ",J204003 = " & " ''"
                    wSql &= ",J204004 = " & " ''"
                    wSql &= ",J204005 = " & " ''"
                    wSql &= ",J204006 = " & " ''"
                    wSql &= ",J204007 = " & " ''"
                    wSql &= ",J204008 = " & " ''"
                    wSql &= ",J204009 = " & " ''"
                    ' Numeric slots of groups J2041, J2044 and J2045 are set to 0. These are the
                    ' same columns J06021Z更23 later fills with computed numbers.
                    wSql &= ",J204101 = " & " " & 0
                    wSql &= ",J204102 = " & " " & 0
                    wSql &= ",J204103 = " & " " & 0
                    wSql &= ",J204104 = " & " " & 0
                    wSql &= ",J204105 = " & " " & 0
                    wSql &= ",J204106 = " & " " & 0
                    wSql &= ",J204107 = " & " " & 0
                    wSql &= ",J204108 = " & " " & 0
                    wSql &= ",J204109 = " & " " & 0
                    wSql &= ",J204401 = " & " " & 0
                    wSql &= ",J204402 = " & " " & 0
                    wSql &= ",J204403 = " & " " & 0
                    wSql &= ",J204404 = " & " " & 0
                    wSql &= ",J204405 = " & " " & 0
                    wSql &= ",J204406 = " & " " & 0
                    wSql &= ",J204407 = " & " " & 0
                    wSql &= ",J204408 = " & " " & 0
                    wSql &= ",J204409 = " & " " & 0
                    wSql &= ",J204501 = " & " " & 0
                    wSql &= ",J204502 = " & " " & 0
                    wSql &= ",J204503 = " & " " & 0
                    wSql &= ",J204504 = " & " " & 0
                    wSql &= ",J204505 = " & " " & 0
                    wSql &= ",J204506 = " & " " & 0
                    wSql &= ",J204507 = " & " " & 0
                    wSql &= ",J204508 = " & " " & 0
                    wSql &= ",J204509 = " & " " & 0
                    ' PKSEQ from the current reader row selects the record to change, and each
                    ' record gets its own ExecuteSql call while the reader is still open.
                    wSql &= " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wSql)
                Loop

            End If
            J06021Z更22 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception("J06021Z更22 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike. reader is still Nothing if ExecuteSql2 itself
            ' threw, hence the check.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Fills slots from JISY07WK. Each tb1 row is joined to every JISY07WK row with the same NENDO,
    ''' TCD and HCD and a DIV from 10 to 18. Each joined pair yields one UPDATE that writes a single
    ''' slot, so a tb1 row matched by three JISY07WK rows is updated three times, once per slot.
    ''' </summary>
    Function J06021Z更23(gikbn1 As Integer) As Boolean

        'SQL文
        Dim sql As String
        Dim reader As Odbc.OdbcDataReader = Nothing
        '戻り値
        J06021Z更23 = False
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J200101 as tb1_J200101"
        sql &= ",tb1.J200102 as tb1_J200102"
        sql &= ",tb1.J200103 as tb1_J200103"
        sql &= ",tb1.J200104 as tb1_J200104"
        sql &= ",tb1.J200105 as tb1_J200105"
        sql &= ",tb1.J200106 as tb1_J200106"
        sql &= ",tb1.J200107 as tb1_J200107"
        sql &= ",tb1.J200108 as tb1_J200108"
        sql &= ",tb1.J200109 as tb1_J200109"
        sql &= ",tb1.J200201 as tb1_J200201"
        sql &= ",tb1.J200202 as tb1_J200202"
        sql &= ",tb1.J200203 as tb1_J200203"
        sql &= ",tb1.J200204 as tb1_J200204"
        sql &= ",tb1.J200205 as tb1_J200205"
        sql &= ",tb1.J200206 as tb1_J200206"
        sql &= ",tb1.J200207 as tb1_J200207"
        sql &= ",tb1.J200208 as tb1_J200208"
        sql &= ",tb1.J200209 as tb1_J200209"
        sql &= ",tb1.J200301 as tb1_J200301"
        sql &= ",tb1.J200302 as tb1_J200302"
        sql &= ",tb1.J200303 as tb1_J200303"
        sql &= ",tb1.J200304 as tb1_J200304"
        sql &= ",tb1.J200305 as tb1_J200305"
        sql &= ",tb1.J200306 as tb1_J200306"
        sql &= ",tb1.J200307 as tb1_J200307"
        sql &= ",tb1.J200308 as tb1_J200308"
        sql &= ",tb1.J200309 as tb1_J200309"
        sql &= ",tb1.J200401 as tb1_J200401"
        sql &= ",tb1.J200402 as tb1_J200402"
        sql &= ",tb1.J200403 as tb1_J200403"
        sql &= ",tb1.J200404 as tb1_J200404"
        sql &= ",tb1.J200405 as tb1_J200405"
        sql &= ",tb1.J200406 as tb1_J200406"
        sql &= ",tb1.J200407 as tb1_J200407"
        sql &= ",tb1.J200408 as tb1_J200408"
        sql &= ",tb1.J200409 as tb1_J200409"
        sql &= ",tb1.J204001 as tb1_J204001"
        sql &= ",tb1.J204002 as tb1_J204002"
        sql &= ",tb1.J204003 as tb1_J204003"
        sql &= ",tb1.J204004 as tb1_J204004"
        sql &= ",tb1.J204005 as tb1_J204005"
        sql &= ",tb1.J204006 as tb1_J204006"
        sql &= ",tb1.J204007 as tb1_J204007"
        sql &= ",tb1.J204008 as tb1_J204008"
        sql &= ",tb1.J204009 as tb1_J204009"
        sql &= ",tb1.J204101 as tb1_J204101"
        sql &= ",tb1.J204102 as tb1_J204102"
        sql &= ",tb1.J204103 as tb1_J204103"
        sql &= ",tb1.J204104 as tb1_J204104"
        sql &= ",tb1.J204105 as tb1_J204105"
        sql &= ",tb1.J204106 as tb1_J204106"
        sql &= ",tb1.J204107 as tb1_J204107"
        sql &= ",tb1.J204108 as tb1_J204108"
        sql &= ",tb1.J204109 as tb1_J204109"
        sql &= ",tb1.J204401 as tb1_J204401"
        sql &= ",tb1.J204402 as tb1_J204402"
        sql &= ",tb1.J204403 as tb1_J204403"
        sql &= ",tb1.J204404 as tb1_J204404"
        sql &= ",tb1.J204405 as tb1_J204405"
        sql &= ",tb1.J204406 as tb1_J204406"
        sql &= ",tb1.J204407 as tb1_J204407"
        sql &= ",tb1.J204408 as tb1_J204408"
        sql &= ",tb1.J204409 as tb1_J204409"
        sql &= ",tb1.J204501 as tb1_J204501"
        sql &= ",tb1.J204502 as tb1_J204502"
        sql &= ",tb1.J204503 as tb1_J204503"
        sql &= ",tb1.J204504 as tb1_J204504"
        sql &= ",tb1.J204505 as tb1_J204505"
        sql &= ",tb1.J204506 as tb1_J204506"
        sql &= ",tb1.J204507 as tb1_J204507"
        sql &= ",tb1.J204508 as tb1_J204508"
        sql &= ",tb1.J204509 as tb1_J204509"
        sql &= ",tb2.DIV as tb2_DIV"
        sql &= ",tb2.J0001 as tb2_J0001"
        sql &= ",tb2.J0002 as tb2_J0002"
        sql &= ",tb2.J0003 as tb2_J0003"
        sql &= ",tb2.J0004 as tb2_J0004"
        sql &= ",tb2.J0040 as tb2_J0040"
        sql &= ",tb2.J0041 as tb2_J0041"
        sql &= ",tb2.J0044 as tb2_J0044"
        sql &= " from JISY07021 as tb1"
        sql &= " inner join JISY07WK as tb2 "
        sql &= "on tb1.NENDO = " & " tb2.NENDO"
        sql &= " and tb1.TCD = " & " tb2.TCD"
        sql &= " and tb1.HCD = " & " tb2.HCD"
        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sql &= " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql &= " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0"
        sql &= ") or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 "
        sql &= " and   " & gikbn1.ToString & "= 1))"
        ' These repeat the ON conditions of the join and do not change which rows are returned.
        sql &= " and " & " tb1.NENDO = tb2.NENDO "
        sql &= " and " & " tb1.TCD = tb2.TCD "
        sql &= " and " & " tb1.HCD = tb2.HCD "
        ' DIV 10 to 18 maps to slots 01 to 09 below; JISY07WK rows outside this range never reach
        ' the loop.
        sql &= " and " & " tb2.DIV >= 10 "
        sql &= " and " & " tb2.DIV <= 18 "
        sql &= " and " & " tb1.DIV = 02"

        Try
            'SELECT文の場合はExecuteSql2を使う
            Dim dr As Object = _database.ExecuteSql2(sql)

            reader = DirectCast(dr, Odbc.OdbcDataReader)
            Dim wSql As String
            If reader.HasRows = True Then
                Do Until reader.Read <> True
                    '項目
                    Dim J0041 As Decimal
                    Dim J0044 As Decimal
                    ' A DBNull in tb2_J0041 or tb2_J0044 fails the conversion to Decimal and ends
                    ' the method through the Catch. J0044 is passed through _common.Round with 4
                    ' digits and ROUND_OFF before it is stored or multiplied.
                    J0041 = reader.Item("tb2_J0041")
                    J0044 = _common.Round(CDec(reader.Item("tb2_J0044")), 4, enmRoundType.ROUND_OFF)
                    wSql = "UPDATE JISY07021 SET "
                    wSql &= " NENDO = " & " '" & CStr(reader.Item("tb1_NENDO") & "").Replace("'", "''") & "'"
                    wSql &= ",TCD = " & " " & reader.Item("tb1_TCD")
                    wSql &= ",HCD = " & " " & reader.Item("tb1_HCD")
                    wSql &= ",DIV = " & " " & reader.Item("tb1_DIV")
                    wSql &= ",CHKKEY = " & " '" & CStr(reader.Item("tb1_CHKKEY") & "").Replace("'", "''") & "'"
                    ' The slot suffix is tb2_DIV minus 9, formatted to two digits. DIV 10 gives 01
                    ' and DIV 18 gives 09. A DIV 13 row gives 04 and so writes J200104, J200204,
                    ' J200304, J200404, J204004, J204104, J204404 and J204504.
                    Dim iChar As Integer = reader.Item("tb2_DIV") - 9
                    ' Text values are quoted, with DBNull turned into an empty string and single
                    ' quotes doubled, as for the key columns.
                    wSql &= ",J2001" & iChar.ToString("d2") & "=" & "'" & CStr(reader.Item("tb2_J0001") & "").Replace("'", "''") & "'"
                    wSql &= ",J2002" & iChar.ToString("d2") & "=" & "'" & CStr(reader.Item("tb2_J0002") & "").Replace("'", "''") & "'"
                    wSql &= ",J2003" & iChar.ToString("d2") & "=" & "'" & CStr(reader.Item("tb2_J0003") & "").Replace("'", "''") & "'"
                    wSql &= ",J2004" & iChar.ToString("d2") & "=" & "'" & CStr(reader.Item("tb2_J0004") & "").Replace("'", "''") & "'"
                    wSql &= ",J2040" & iChar.ToString("d2") & "=" & "'" & CStr(reader.Item("tb2_J0040") & "").Replace("'", "''") & "'"
                    ' J0041 and the rounded J0044 go in unquoted, as the string form of their
                    ' Decimal values.
                    wSql &= ",J2041" & iChar.ToString("d2") & "=" & J0041
                    wSql &= ",J2044" & iChar.ToString("d2") & "=" & J0044
                    ' J2045 is the product of J0041 and the rounded J0044, passed to _common.Round
                    ' with 0 digits and ROUND_DOWN. For example, J0041 = 12 and J0044 = 0.3333
                    ' give 3.9996 before that rounding.
                    wSql &= ",J2045" & iChar.ToString("d2") & "=" & _common.Round(J0041 * J0044, 0, enmRoundType.ROUND_DOWN)
                    ' Only this slot's columns and the key columns change; the other slots of the
                    ' row keep whatever earlier updates left there.
                    wSql &= " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    ' If two JISY07WK rows share NENDO, TCD, HCD and DIV, the same slot is written
                    ' twice and the row read last wins.
                    _database.ExecuteSql(wSql)
                Loop

            End If
            ' Reached only after every joined row has been written; an empty result also returns
            ' True.
            J06021Z更23 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J06021Z更23 " & ex.Message, ex)
        Finally
            ' Releases the reader on every path, including when the query or a later UPDATE threw.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function

End Class
