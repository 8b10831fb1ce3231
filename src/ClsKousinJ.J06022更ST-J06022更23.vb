' Fills per-insurer result slots in JISY07021 from the ranked rows of the work table JISY07WK, for
' the fiscal year, prefecture and insurer scope held by the class. J06022更ST ranks work rows
' inside each TCD/HCD group and writes the rank into DIV. J06022更22 blanks all seven slots
' (suffixes 01 to 07) of the matching DIV 01 rows. J06022更23 copies each work row with DIV up to 7
' into the slot named by that DIV. Each method reads with a reader from _database.ExecuteSql2 and
' issues one UPDATE per row through _database.ExecuteSql; it returns True on success or throws an
' exception prefixed with its own name.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '変数

    Public Function J06022更ST() As Boolean

        ' Rewrites DIV in every JISY07WK row as a 1-based rank within its TCD/HCD group. The order
        ' is the one set by the ORDER BY below, so ranks follow J0041 from highest to lowest. The
        ' later join in J06022更23 uses this DIV as the two-digit column suffix.
        Dim readDr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String
        Dim sqlU As String

        ' These hold the TCD and HCD of the previous row, so a change in either starts a new
        ' group. They start at 0, so the first row counts as a new group. If that row has TCD 0
        ' and HCD 0, the else branch still gives wkDiv 0 + 1 = 1.
        Dim wkTcd As Integer = 0
        Dim wkHcd As Integer = 0
        Dim wkDiv As Integer = 0

        'データリードクエリー作成①
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"                     '年度
        sql += ",tb1.TUKI as tb1_TUKI"                       '月
        sql += ",tb1.TCD as tb1_TCD"                         '都道府県コード
        sql += ",tb1.HCD as tb1_HCD"                         '保険者ｺｰﾄﾞ
        sql += ",tb1.DIV as tb1_DIV"                         '項目
        sql += ",tb1.CHKKEY as tb1_CHKKEY"                   'キー
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0040 as tb1_J0040"
        sql += ",tb1.J0041 as tb1_J0041"
        sql += ",tb1.J0042 as tb1_J0042"
        sql += ",tb1.J0044 as tb1_J0044"
        sql += ",tb1.J0045 as tb1_J0045"

        '-------------------------------------
        ' 2021/04/22 追加 ここから -------
        '-------------------------------------

        sql += " from JISY07WK as tb1"

        ' Rows of one insurer arrive together, highest J0041 first, with J0001 breaking ties. The
        ' rank counter depends on this order.
        sql += " order by tb1.HCD,tb1.J0041 desc,tb1.J0001;"

        Try
            'データリード実行①
            readDr = _database.ExecuteSql2(sql)

            ' An empty table skips the loop and still returns True.
            If readDr.HasRows Then
                Do Until readDr.Read = False


                    '  主キー項目
                    '  保険者コード

                    If wkTcd <> readDr("tb1_TCD") _
                        Or wkHcd <> readDr("tb1_HCD") Then

                        ' The first row of a new group gets rank 1. For example, three rows for
                        ' one HCD receive 1, 2, 3, and the next HCD restarts at 1.
                        wkTcd = readDr("tb1_TCD")
                        wkHcd = readDr("tb1_HCD")
                        wkDiv = 1

                    Else
                        ' Same TCD and HCD as the previous row, so the rank goes up by one.
                        wkDiv = wkDiv + 1
                    End If

                    'データ更新クエリー作成②
                    sqlU = "UPDATE JISY07WK SET "
                    ' DIV is updated while the reader stays open. The sort keys HCD, J0041 and
                    ' J0001 are not touched, so the order already being read does not depend on
                    ' the new values.
                    sqlU += " DIV =  " & wkDiv
                    ' Each row is located by CHKKEY. Single quotes are doubled so that the key
                    ' stays inside the SQL string literal.
                    sqlU += " where CHKKEY =" & "'" & readDr("tb1_CHKKEY").ToString.Replace("'", "''") & "';"

                    'データ更新実行②
                    _database.ExecuteSql(sqlU)

                Loop


            End If

            ' Reached only when every update succeeded. Any failure goes to Catch, so the method
            ' returns True or throws.
            rtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J06022更ST " + ex.Message, ex)
        Finally
            ' The Finally block releases the reader on success and on failure.
            If readDr IsNot Nothing Then
                readDr.Dispose()
            End If
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Clears all seven slots of the J2001 to J2045 column families in the selected JISY07021 DIV
    ''' 01 rows. This way, slots that J06022更23 does not fill stay blank or zero. Text columns
    ''' become empty strings and the J2041, J2044 and J2045 families become 0.
    ''' </summary>
    Public Function J06022更22(gikbn1 As Integer) As Boolean

        Dim readDr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String
        Dim sqlU As String

        'データリードクエリー作成()
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"                     '年度
        sql += ",tb1.TUKI as tb1_TUKI"                       '月
        sql += ",tb1.TCD as tb1_TCD"                         '都道府県コード
        sql += ",tb1.HCD as tb1_HCD"                         '保険者ｺｰﾄﾞ
        sql += ",tb1.DIV as tb1_DIV"                         '項目
        sql += ",tb1.CHKKEY as tb1_CHKKEY"                   'キー
        sql += ",tb1.J200101 as tb1_J200101"
        sql += ",tb1.J200102 as tb1_J200102"
        sql += ",tb1.J200103 as tb1_J200103"
        sql += ",tb1.J200104 as tb1_J200104"
        sql += ",tb1.J200105 as tb1_J200105"
        sql += ",tb1.J200106 as tb1_J200106"
        sql += ",tb1.J200107 as tb1_J200107"
        sql += ",tb1.J200201 as tb1_J200201"
        sql += ",tb1.J200202 as tb1_J200202"
        sql += ",tb1.J200203 as tb1_J200203"
        sql += ",tb1.J200204 as tb1_J200204"
        sql += ",tb1.J200205 as tb1_J200205"
        sql += ",tb1.J200206 as tb1_J200206"
        sql += ",tb1.J200207 as tb1_J200207"
        sql += ",tb1.J200301 as tb1_J200301"
        sql += ",tb1.J200302 as tb1_J200302"
        sql += ",tb1.J200303 as tb1_J200303"
        sql += ",tb1.J200304 as tb1_J200304"
        sql += ",tb1.J200305 as tb1_J200305"
        sql += ",tb1.J200306 as tb1_J200306"
        sql += ",tb1.J200307 as tb1_J200307"
        sql += ",tb1.J200401 as tb1_J200401"
        sql += ",tb1.J200402 as tb1_J200402"
        sql += ",tb1.J200403 as tb1_J200403"
        sql += ",tb1.J200404 as tb1_J200404"
        sql += ",tb1.J200405 as tb1_J200405"
        sql += ",tb1.J200406 as tb1_J200406"
        sql += ",tb1.J200407 as tb1_J200407"
        sql += ",tb1.J204001 as tb1_J204001"
        sql += ",tb1.J204002 as tb1_J204002"
        sql += ",tb1.J204003 as tb1_J204003"
        sql += ",tb1.J204004 as tb1_J204004"
        sql += ",tb1.J204005 as tb1_J204005"
        sql += ",tb1.J204006 as tb1_J204006"
        sql += ",tb1.J204007 as tb1_J204007"
        sql += ",tb1.J204101 as tb1_J204101"
        sql += ",tb1.J204102 as tb1_J204102"
        sql += ",tb1.J204103 as tb1_J204103"
        sql += ",tb1.J204104 as tb1_J204104"
        sql += ",tb1.J204105 as tb1_J204105"
        sql += ",tb1.J204106 as tb1_J204106"
        sql += ",tb1.J204107 as tb1_J204107"
        sql += ",tb1.J204401 as tb1_J204401"
        sql += ",tb1.J204402 as tb1_J204402"
        sql += ",tb1.J204403 as tb1_J204403"
        sql += ",tb1.J204404 as tb1_J204404"
        sql += ",tb1.J204405 as tb1_J204405"
        sql += ",tb1.J204406 as tb1_J204406"
        sql += ",tb1.J204407 as tb1_J204407"
        sql += ",tb1.J204501 as tb1_J204501"
        sql += ",tb1.J204502 as tb1_J204502"
        sql += ",tb1.J204503 as tb1_J204503"
        sql += ",tb1.J204504 as tb1_J204504"
        sql += ",tb1.J204505 as tb1_J204505"
        sql += ",tb1.J204506 as tb1_J204506"
        sql += ",tb1.J204507 as tb1_J204507"

        '-------------------------------------
        ' 2021/04/22 追加 ここから -------
        '-------------------------------------

        sql += " from JISY07021 as tb1"

        ' With gikbn1 = 0, only the insurer InsurerNumber matches. With gikbn1 = 1, every insurer
        ' of the prefecture whose 保険者マスタ row has SEL = 1 matches. Any other gikbn1 value satisfies
        ' neither branch, so no rows are selected. NENDO is compared as a quoted string, TCD and
        ' HCD as numbers, and DIV = 01 as the number 1.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and " _
            & " HCD = tb1.HCD) " _
            & " = 1 " _
            & " and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.DIV = 01 "

        '------------------------------------
        ' 2021/04/22 追加 ここまで ------
        '------------------------------------

        Try
            'データリード実行
            readDr = _database.ExecuteSql2(sql)

            If readDr.HasRows Then
                Do Until readDr.Read = False

                    'データ更新クエリー作成②
                    sqlU = "UPDATE JISY07021 SET "
                    '   -------------------------------------
                    '   ' 2021/04/23 追加 ここから -------
                    '   -------------------------------------

                    '  主キー項目
                    sqlU += " NENDO =  " & "'" & readDr("tb1_NENDO") & "'"
                    ' The key columns are written back with the values just read, so they stay
                    ' unchanged. Only the columns listed next actually change.
                    sqlU += ",TCD =  " & readDr("tb1_TCD")
                    sqlU += ",HCD =  " & readDr("tb1_HCD")
                    sqlU += ",DIV =  " & readDr("tb1_DIV")
                    sqlU += ",CHKKEY =  " & "'" & readDr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' The code, name and J2040 text columns of slots 01 to 07 are set to empty
                    ' strings.
                    sqlU += ",J200101 =  " & "''"
                    sqlU += ",J200102 =  " & "''"
                    sqlU += ",J200103 =  " & "''"
                    sqlU += ",J200104 =  " & "''"
                    sqlU += ",J200105 =  " & "''"
                    sqlU += ",J200106 =  " & "''"
                    sqlU += ",J200107 =  " & "''"
                    sqlU += ",J200201 =  " & "''"
                    sqlU += ",J200202 =  " & "''"
                    sqlU += ",J200203 =  " & "''"
                    sqlU += ",J200204 =  " & "''"
                    sqlU += ",J200205 =  " & "''"
                    sqlU += ",J200206 =  " & "''"
                    sqlU += ",J200207 =  " & "''"
                    sqlU += ",J200301 =  " & "''"
                    sqlU += ",J200302 =  " & "''"
                    sqlU += ",J200303 =  " & "''"
                    sqlU += ",J200304 =  " & "''"
                    sqlU += ",J200305 =  " & "''"
                    sqlU += ",J200306 =  " & "''"
                    sqlU += ",J200307 =  " & "''"
                    sqlU += ",J200401 =  " & "''"
                    sqlU += ",J200402 =  " & "''"
                    sqlU += ",J200403 =  " & "''"
                    sqlU += ",J200404 =  " & "''"
                    sqlU += ",J200405 =  " & "''"
                    sqlU += ",J200406 =  " & "''"
                    sqlU += ",J200407 =  " & "''"
                    sqlU += ",J204001 =  " & "''"
                    sqlU += ",J204002 =  " & "''"
                    sqlU += ",J204003 =  " & "''"
                    sqlU += ",J204004 =  " & "''"
                    sqlU += ",J204005 =  " & "''"
                    sqlU += ",J204006 =  " & "''"
                    sqlU += ",J204007 =  " & "''"
                    ' The numeric families J2041, J2044 and J2045 are set to 0 rather than to an
                    ' empty string.
                    sqlU += ",J204101 =  " & 0
                    sqlU += ",J204102 =  " & 0
                    sqlU += ",J204103 =  " & 0
                    sqlU += ",J204104 =  " & 0
                    sqlU += ",J204105 =  " & 0
                    sqlU += ",J204106 =  " & 0
                    sqlU += ",J204107 =  " & 0
                    sqlU += ",J204401 =  " & 0
                    sqlU += ",J204402 =  " & 0
                    sqlU += ",J204403 =  " & 0
                    sqlU += ",J204404 =  " & 0
                    sqlU += ",J204405 =  " & 0
                    sqlU += ",J204406 =  " & 0
                    sqlU += ",J204407 =  " & 0
                    sqlU += ",J204501 =  " & 0
                    sqlU += ",J204502 =  " & 0
                    sqlU += ",J204503 =  " & 0
                    sqlU += ",J204504 =  " & 0
                    sqlU += ",J204505 =  " & 0
                    sqlU += ",J204506 =  " & 0
                    sqlU += ",J204507 =  " & 0

                    ' The row is located by PKSEQ, so exactly the row that was read is updated.
                    sqlU += " where PKSEQ = " & readDr("tb1_PKSEQ") & ";"

                    'データ更新実行②
                    _database.ExecuteSql(sqlU)

                Loop

            End If

            rtn = True

        Catch ex As Exception
            Throw New Exception("J06022更22 " + ex.Message, ex)
        Finally
            If readDr IsNot Nothing Then
                readDr.Dispose()
            End If
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Fills the slots of each selected JISY07021 DIV 01 row from the JISY07WK rows with the same
    ''' NENDO, TCD and HCD. Each work row goes into the column suffix given by its DIV. The scope
    ''' filter is the same as in J06022更22, controlled by gikbn1.
    ''' </summary>
    Public Function J06022更23(gikbn1 As Integer) As Boolean


        Dim readDr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String
        Dim sqlU As String

        ' Both values are held as Decimal so that the product in J2045 is computed without
        ' floating-point error.
        Dim J0041 As Decimal
        Dim J0044 As Decimal

        'データリードクエリー作成①
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"                     '年度
        sql += ",tb1.TUKI as tb1_TUKI"                       '月
        sql += ",tb1.TCD as tb1_TCD"                         '都道府県コード
        sql += ",tb1.HCD as tb1_HCD"                         '保険者ｺｰﾄﾞ
        sql += ",tb1.DIV as tb1_DIV"                         '項目
        sql += ",tb1.CHKKEY as tb1_CHKKEY"                   'キー
        sql += ",tb1.J200101 as tb1_J200101"
        sql += ",tb1.J200102 as tb1_J200102"
        sql += ",tb1.J200103 as tb1_J200103"
        sql += ",tb1.J200104 as tb1_J200104"
        sql += ",tb1.J200105 as tb1_J200105"
        sql += ",tb1.J200106 as tb1_J200106"
        sql += ",tb1.J200107 as tb1_J200107"
        sql += ",tb1.J200201 as tb1_J200201"
        sql += ",tb1.J200202 as tb1_J200202"
        sql += ",tb1.J200203 as tb1_J200203"
        sql += ",tb1.J200204 as tb1_J200204"
        sql += ",tb1.J200205 as tb1_J200205"
        sql += ",tb1.J200206 as tb1_J200206"
        sql += ",tb1.J200207 as tb1_J200207"
        sql += ",tb1.J200301 as tb1_J200301"
        sql += ",tb1.J200302 as tb1_J200302"
        sql += ",tb1.J200303 as tb1_J200303"
        sql += ",tb1.J200304 as tb1_J200304"
        sql += ",tb1.J200305 as tb1_J200305"
        sql += ",tb1.J200306 as tb1_J200306"
        sql += ",tb1.J200307 as tb1_J200307"
        sql += ",tb1.J200401 as tb1_J200401"
        sql += ",tb1.J200402 as tb1_J200402"
        sql += ",tb1.J200403 as tb1_J200403"
        sql += ",tb1.J200404 as tb1_J200404"
        sql += ",tb1.J200405 as tb1_J200405"
        sql += ",tb1.J200406 as tb1_J200406"
        sql += ",tb1.J200407 as tb1_J200407"
        sql += ",tb1.J204001 as tb1_J204001"
        sql += ",tb1.J204002 as tb1_J204002"
        sql += ",tb1.J204003 as tb1_J204003"
        sql += ",tb1.J204004 as tb1_J204004"
        sql += ",tb1.J204005 as tb1_J204005"
        sql += ",tb1.J204006 as tb1_J204006"
        sql += ",tb1.J204007 as tb1_J204007"
        sql += ",tb1.J204101 as tb1_J204101"
        sql += ",tb1.J204102 as tb1_J204102"
        sql += ",tb1.J204103 as tb1_J204103"
        sql += ",tb1.J204104 as tb1_J204104"
        sql += ",tb1.J204105 as tb1_J204105"
        sql += ",tb1.J204106 as tb1_J204106"
        sql += ",tb1.J204107 as tb1_J204107"
        sql += ",tb1.J204401 as tb1_J204401"
        sql += ",tb1.J204402 as tb1_J204402"
        sql += ",tb1.J204403 as tb1_J204403"
        sql += ",tb1.J204404 as tb1_J204404"
        sql += ",tb1.J204405 as tb1_J204405"
        sql += ",tb1.J204406 as tb1_J204406"
        sql += ",tb1.J204407 as tb1_J204407"
        sql += ",tb1.J204501 as tb1_J204501"
        sql += ",tb1.J204502 as tb1_J204502"
        sql += ",tb1.J204503 as tb1_J204503"
        sql += ",tb1.J204504 as tb1_J204504"
        sql += ",tb1.J204505 as tb1_J204505"
        sql += ",tb1.J204506 as tb1_J204506"
        sql += ",tb1.J204507 as tb1_J204507"

        '------------------------------------
        ' 2021/04/22 追加 ここから ------
        '------------------------------------

        sql += ",tb2.DIV as tb2_DIV"                         '項目
        sql += ",tb2.J0001 as tb2_J0001"
        sql += ",tb2.J0002 as tb2_J0002"
        sql += ",tb2.J0003 as tb2_J0003"
        sql += ",tb2.J0004 as tb2_J0004"
        sql += ",tb2.J0040 as tb2_J0040"
        sql += ",tb2.J0041 as tb2_J0041"
        sql += ",tb2.J0044 as tb2_J0044"

        sql += " from JISY07021 as tb1"
        ' The inner join yields one result row per matching work row. A JISY07021 row is therefore
        ' updated once for each of its work rows, each time into a different slot. Rows without a
        ' work row are not updated at all.
        sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' tb2.DIV <= 7 keeps suffixes within 01 to 07, the only slot columns that exist. The
        ' repeated NENDO, TCD and HCD equalities give the same result as the join condition.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and " _
            & " HCD = tb1.HCD) " _
            & " = 1 " _
            & " and   " & gikbn1.ToString & "= 1))" _
            & " and  tb1.NENDO = tb2.NENDO " _
            & " and  tb1.TCD = tb2.TCD " _
            & " and  tb1.HCD = tb2.HCD " _
            & " and  tb2.DIV <= 7  " _
            & " and  tb1.DIV = 01"

        '------------------------------------
        ' 2021/04/22 追加 ここまで ------
        '------------------------------------

        Try
            'データリード実行①
            readDr = _database.ExecuteSql2(sql)

            If readDr.HasRows Then
                Do Until readDr.Read = False

                    ' The value is implicitly converted to Decimal, so a NULL in tb2_J0041 throws,
                    ' and Catch wraps the error.
                    J0041 = readDr("tb2_J0041")
                    ' J0044 is rounded to four decimal places with ROUND_OFF before it is both
                    ' stored and multiplied.
                    J0044 = _common.Round(readDr("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    'データ更新クエリー作成②
                    sqlU = "UPDATE JISY07021 SET "

                    '  主キー項目
                    sqlU += " NENDO =  " & "'" & readDr("tb1_NENDO") & "'"
                    sqlU += ",TCD =  " & readDr("tb1_TCD")
                    sqlU += ",HCD =  " & readDr("tb1_HCD")
                    sqlU += ",DIV =  " & readDr("tb1_DIV")
                    sqlU += ",CHKKEY =  " & "'" & readDr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    '項目１
                    Dim tb2_DIV As Integer = readDr("tb2_DIV")
                    ' The work row's DIV becomes a two-digit suffix, for example 3 gives "03" and
                    ' therefore column J200103. Text values have their single quotes doubled.
                    sqlU += ",J2001" & tb2_DIV.ToString("d2") & "=" & "'" & readDr("tb2_J0001").ToString.Replace("'", "''") & "'"
                    sqlU += ",J2002" & tb2_DIV.ToString("d2") & "=" & "'" & readDr("tb2_J0002").ToString.Replace("'", "''") & "'"
                    sqlU += ",J2003" & tb2_DIV.ToString("d2") & "=" & "'" & readDr("tb2_J0003").ToString.Replace("'", "''") & "'"
                    sqlU += ",J2004" & tb2_DIV.ToString("d2") & "=" & "'" & readDr("tb2_J0004").ToString.Replace("'", "''") & "'"

                    sqlU += ",J2040" & tb2_DIV.ToString("d2") & "=" & "'" & readDr("tb2_J0040").ToString.Replace("'", "''") & "'"
                    ' The Decimal values are placed in the SQL unquoted, as numbers.
                    sqlU += ",J2041" & tb2_DIV.ToString("d2") & "=" & J0041
                    sqlU += ",J2044" & tb2_DIV.ToString("d2") & "=" & J0044
                    ' J2045 is the product of J0041 and the already rounded J0044, rounded down to
                    ' 0 decimal places. For example, 1234 × 0.1235 = 152.399 is stored as 152.
                    sqlU += ",J2045" & tb2_DIV.ToString("d2") & "=" & _common.Round(J0041 * J0044, 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ points to the tb1 row. Several joined rows with the same PKSEQ fill
                    ' different slots of that one row.
                    sqlU += " where PKSEQ = " & readDr("tb1_PKSEQ") & ";"

                    'データ更新実行②
                    _database.ExecuteSql(sqlU)

                Loop

            End If

            ' Set only after all joined rows are written. An empty join result also returns True.
            rtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept
            ' inside.
            Throw New Exception("J06022更23 " + ex.Message, ex)
        Finally
            If readDr IsNot Nothing Then
                readDr.Dispose()
            End If
        End Try

        Return rtn

    End Function

End Class
