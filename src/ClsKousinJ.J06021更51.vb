' Recomputes summary columns of JISY07021 rows for the current fiscal year, prefecture and
' division 00, picking rows either for one insurer or for every insurer flagged in 保険者マスタ,
' depending on gikbn1. For each selected row it takes two netted figures from JISY091 for group 1
' and two from JISY0912 for group 2 through Refer2. It also totals two nine-column bands of the
' row itself for each group. It then writes these figures and their sums back with one UPDATE
' keyed on PKSEQ. The reader stays open for the whole loop while each update runs through
' _database, and it is disposed in Finally.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math

Partial Public Class ClsKousinJ

    '*******************************************************************************
    '処理名：更新
    '　　　：[JISY07021]
    '機能　：対象年度のJISY07021の集計項目を更新する
    '
    '*******************************************************************************
    Public Function J06021更51(gikbn1 As Integer) As Boolean

        ' Declared outside Try so Finally can see and dispose it even when the query itself fails.
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' Stays False until the loop completes; because Catch rethrows, the caller sees either
        ' True or an exception.
        Dim retValue As Boolean = False

        'DBよりデータ取得
        Dim sql As String = ""

        '全項目
        sql = "select "
        ' Every column gets a tb1_ alias, and all later reader lookups use those aliases, so
        ' renaming a column here means renaming its reader key as well.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J1021 as tb1_J1021"
        sql = sql & ",tb1.J1031 as tb1_J1031"
        sql = sql & ",tb1.J100101 as tb1_J100101"
        sql = sql & ",tb1.J100102 as tb1_J100102"
        sql = sql & ",tb1.J100103 as tb1_J100103"
        sql = sql & ",tb1.J100104 as tb1_J100104"
        sql = sql & ",tb1.J100105 as tb1_J100105"
        sql = sql & ",tb1.J100106 as tb1_J100106"
        sql = sql & ",tb1.J100107 as tb1_J100107"
        sql = sql & ",tb1.J100108 as tb1_J100108"
        sql = sql & ",tb1.J100109 as tb1_J100109"
        sql = sql & ",tb1.J100201 as tb1_J100201"
        sql = sql & ",tb1.J100202 as tb1_J100202"
        sql = sql & ",tb1.J100203 as tb1_J100203"
        sql = sql & ",tb1.J100204 as tb1_J100204"
        sql = sql & ",tb1.J100205 as tb1_J100205"
        sql = sql & ",tb1.J100206 as tb1_J100206"
        sql = sql & ",tb1.J100207 as tb1_J100207"
        sql = sql & ",tb1.J100208 as tb1_J100208"
        sql = sql & ",tb1.J100209 as tb1_J100209"
        sql = sql & ",tb1.J100301 as tb1_J100301"
        sql = sql & ",tb1.J100302 as tb1_J100302"
        sql = sql & ",tb1.J100303 as tb1_J100303"
        sql = sql & ",tb1.J100304 as tb1_J100304"
        sql = sql & ",tb1.J100305 as tb1_J100305"
        sql = sql & ",tb1.J100306 as tb1_J100306"
        sql = sql & ",tb1.J100307 as tb1_J100307"
        sql = sql & ",tb1.J100308 as tb1_J100308"
        sql = sql & ",tb1.J100309 as tb1_J100309"
        sql = sql & ",tb1.J100401 as tb1_J100401"
        sql = sql & ",tb1.J100402 as tb1_J100402"
        sql = sql & ",tb1.J100403 as tb1_J100403"
        sql = sql & ",tb1.J100404 as tb1_J100404"
        sql = sql & ",tb1.J100405 as tb1_J100405"
        sql = sql & ",tb1.J100406 as tb1_J100406"
        sql = sql & ",tb1.J100407 as tb1_J100407"
        sql = sql & ",tb1.J100408 as tb1_J100408"
        sql = sql & ",tb1.J100409 as tb1_J100409"
        sql = sql & ",tb1.J104001 as tb1_J104001"
        sql = sql & ",tb1.J104002 as tb1_J104002"
        sql = sql & ",tb1.J104003 as tb1_J104003"
        sql = sql & ",tb1.J104004 as tb1_J104004"
        sql = sql & ",tb1.J104005 as tb1_J104005"
        sql = sql & ",tb1.J104006 as tb1_J104006"
        sql = sql & ",tb1.J104007 as tb1_J104007"
        sql = sql & ",tb1.J104008 as tb1_J104008"
        sql = sql & ",tb1.J104009 as tb1_J104009"
        sql = sql & ",tb1.J104101 as tb1_J104101"
        sql = sql & ",tb1.J104102 as tb1_J104102"
        sql = sql & ",tb1.J104103 as tb1_J104103"
        sql = sql & ",tb1.J104104 as tb1_J104104"
        sql = sql & ",tb1.J104105 as tb1_J104105"
        sql = sql & ",tb1.J104106 as tb1_J104106"
        sql = sql & ",tb1.J104107 as tb1_J104107"
        sql = sql & ",tb1.J104108 as tb1_J104108"
        sql = sql & ",tb1.J104109 as tb1_J104109"
        sql = sql & ",tb1.J104401 as tb1_J104401"
        sql = sql & ",tb1.J104402 as tb1_J104402"
        sql = sql & ",tb1.J104403 as tb1_J104403"
        sql = sql & ",tb1.J104404 as tb1_J104404"
        sql = sql & ",tb1.J104405 as tb1_J104405"
        sql = sql & ",tb1.J104406 as tb1_J104406"
        sql = sql & ",tb1.J104407 as tb1_J104407"
        sql = sql & ",tb1.J104408 as tb1_J104408"
        sql = sql & ",tb1.J104409 as tb1_J104409"
        sql = sql & ",tb1.J104501 as tb1_J104501"
        sql = sql & ",tb1.J104502 as tb1_J104502"
        sql = sql & ",tb1.J104503 as tb1_J104503"
        sql = sql & ",tb1.J104504 as tb1_J104504"
        sql = sql & ",tb1.J104505 as tb1_J104505"
        sql = sql & ",tb1.J104506 as tb1_J104506"
        sql = sql & ",tb1.J104507 as tb1_J104507"
        sql = sql & ",tb1.J104508 as tb1_J104508"
        sql = sql & ",tb1.J104509 as tb1_J104509"
        sql = sql & ",tb1.J1201 as tb1_J1201"
        sql = sql & ",tb1.J1205 as tb1_J1205"
        sql = sql & ",tb1.J1211 as tb1_J1211"
        sql = sql & ",tb1.J1215 as tb1_J1215"
        sql = sql & ",tb1.J2021 as tb1_J2021"
        sql = sql & ",tb1.J2031 as tb1_J2031"
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"
        sql = sql & ",tb1.J2201 as tb1_J2201"
        sql = sql & ",tb1.J2205 as tb1_J2205"
        sql = sql & ",tb1.J2211 as tb1_J2211"
        sql = sql & ",tb1.J2215 as tb1_J2215"
        sql = sql & " from JISY07021 as tb1"

        ' NENDO is compared as a quoted string built from FiscalYear, while TCD is compared
        ' unquoted as a number taken from PrefectureNumber.
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "'" & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 is embedded as a literal so the database itself picks a branch: with 0, only rows
        ' whose HCD equals InsurerNumber pass; with 1, the subquery below decides; any other value
        ' makes both branches false and selects no rows.
        sql = sql & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0)" & " or "
        ' The scalar subquery reads SEL from 保険者マスタ for the same TCD and HCD, and a row qualifies
        ' when that value is 1. Example: gikbn1 = 1 and the master row for HCD 305 has SEL = 1, so
        ' the row for 305 is included whatever InsurerNumber is.
        sql = sql & "( (select SEL from 保険者マスタ where " & " TCD " & "=" & " tb1.TCD " & " and " & " HCD " & "=" & " tb1.HCD" & ")" & "  = 1 " & " and  " & " " & gikbn1.ToString & "=" & " 1)" & ")"

        ' BETWEEN is inclusive, so HCD 300 and 887 are both kept; this range applies to both
        ' gikbn1 branches.
        sql = sql & "  and  tb1.HCD between 300 and 887 "
        ' DIV is compared as a number, so 00 matches DIV 0; rows of other divisions, such as the
        ' DIV 02 rows looked up further down, are not updated here.
        sql = sql & " and  tb1.DIV = 00 "

        Try
            ' Rows are read forward one at a time, and each row's UPDATE is issued before the next
            ' row is read.
            reader = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped, nothing is updated and the method still
            ' returns True.
            If reader.HasRows Then
                Dim wStrDate As String = ""

                Dim I21If01 As Date

                ' The two group 1 figures come from JISY091 and the two group 2 figures from
                ' JISY0912; all four are fetched again for every row.
                Dim wJ1021 As Decimal
                Dim wJ1031 As Decimal
                Dim wJ2021 As Decimal
                Dim wJ2031 As Decimal

                Do While reader.Read()

                    I21If01 = reader("tb1_NENDO")

                    ' Refer2 is given a table, an arithmetic expression over paired columns, and a
                    ' filter on this row's NENDO, TCD and HCD, and its result is taken as a
                    ' Decimal. This expression nets three column pairs; the one on the next line
                    ' nets five.
                    wJ1021 = Refer2("JISY091", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")
                    wJ1031 = Refer2("JISY091", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")

                    Dim ZENKAI1 As Decimal
                    Dim ZENKAI2 As Decimal

                    ' CDec throws on a DBNull column, and Catch turns that into an exception that
                    ' stops the run, so all nine band columns must hold values.
                    ZENKAI1 = CDec(reader("tb1_J104101")) +
                              CDec(reader("tb1_J104102")) +
                              CDec(reader("tb1_J104103")) +
                              CDec(reader("tb1_J104104")) +
                              CDec(reader("tb1_J104105")) +
                              CDec(reader("tb1_J104106")) +
                              CDec(reader("tb1_J104107")) +
                              CDec(reader("tb1_J104108")) +
                              CDec(reader("tb1_J104109"))

                    ' Same nine-column total, this time over the J1045 band; it feeds J1205 and
                    ' J1215 instead of ZENKAI1.
                    ZENKAI2 = CDec(reader("tb1_J104501")) +
                              CDec(reader("tb1_J104502")) +
                              CDec(reader("tb1_J104503")) +
                              CDec(reader("tb1_J104504")) +
                              CDec(reader("tb1_J104505")) +
                              CDec(reader("tb1_J104506")) +
                              CDec(reader("tb1_J104507")) +
                              CDec(reader("tb1_J104508")) +
                              CDec(reader("tb1_J104509"))

                    ' The same two expressions as for group 1, run against JISY0912, feed the
                    ' J20xx columns.
                    wJ2021 = Refer2("JISY0912", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")
                    wJ2031 = Refer2("JISY0912", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")

                    Dim ZENKAI121 As Decimal
                    Dim ZENKAI122 As Decimal

                    ' Group 2 counterparts of ZENKAI1 and ZENKAI2, built from the J2041 and J2045
                    ' bands.
                    ZENKAI121 = CDec(reader("tb1_J204101")) +
                              CDec(reader("tb1_J204102")) +
                              CDec(reader("tb1_J204103")) +
                              CDec(reader("tb1_J204104")) +
                              CDec(reader("tb1_J204105")) +
                              CDec(reader("tb1_J204106")) +
                              CDec(reader("tb1_J204107")) +
                              CDec(reader("tb1_J204108")) +
                              CDec(reader("tb1_J204109"))

                    ZENKAI122 = CDec(reader("tb1_J204501")) +
                              CDec(reader("tb1_J204502")) +
                              CDec(reader("tb1_J204503")) +
                              CDec(reader("tb1_J204504")) +
                              CDec(reader("tb1_J204505")) +
                              CDec(reader("tb1_J204506")) +
                              CDec(reader("tb1_J204507")) +
                              CDec(reader("tb1_J204508")) +
                              CDec(reader("tb1_J204509"))

                    ' The statement is rebuilt from scratch on each pass, so no SET clause carries
                    ' over from one row to the next.
                    wStrDate = "UPDATE JISY07021 SET "

                    ' The key columns are written back with the values just read, so they stay
                    ' unchanged; NENDO is quoted as a string, as in the select.
                    wStrDate += " NENDO =  '" & reader("tb1_NENDO") & "'"
                    wStrDate += ",TCD =  " & reader("tb1_TCD")
                    wStrDate += ",HCD =  " & reader("tb1_HCD")
                    wStrDate += ",DIV =  " & reader("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays inside its SQL
                    ' string literal.
                    wStrDate += ",CHKKEY =  '" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    wStrDate += ",J1021 =  " & wJ1021
                    wStrDate += ",J1031 =  " & wJ1031

                    wStrDate += ",J1201 =  " & ZENKAI1
                    wStrDate += ",J1205 =  " & ZENKAI2
                    ' In VB + binds tighter than &, so the three Decimals are summed before being
                    ' appended. Example: wJ1021 = 100, wJ1031 = 50 and ZENKAI1 = 30 give J1211 =
                    ' 180.
                    wStrDate += ",J1211 =  " & wJ1021 +
                                                 wJ1031 +
                                                 ZENKAI1
                    ' Same as J1211 but with the J1045 band total; with ZENKAI2 = 40 in the
                    ' example above, J1215 = 190.
                    wStrDate += ",J1215 =  " & wJ1021 +
                                                 wJ1031 +
                                                 ZENKAI2

                    wStrDate += ",J2021 =  " & wJ2021
                    wStrDate += ",J2031 =  " & wJ2031

                    wStrDate += ",J2201 =  " & ZENKAI121
                    wStrDate += ",J2205 =  " & ZENKAI122

                    ' Unlike J1211, the group 2 total adds a fourth term: J2201 taken from the DIV
                    ' 02 row with the same NENDO, TCD and HCD. Example: 100 + 50 + 30 plus a DIV
                    ' 02 J2201 of 20 gives J2211 = 200.
                    wStrDate += ",J2211 =  " & wJ2021 + wJ2031 + ZENKAI121 + Refer2("JISY07021", "J2201", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "02", "")
                    ' Mirrors J2211, using ZENKAI122 and the J2205 value of the same DIV 02 row.
                    wStrDate += ",J2215 =  " & wJ2021 + wJ2031 + ZENKAI122 + Refer2("JISY07021", "J2205", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "02", "")

                    ' PKSEQ selects exactly the row just read, so each statement changes only that
                    ' row.
                    wStrDate += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    'DB更新処理実行
                    _database.ExecuteSql(wStrDate)

                Loop
            End If
            ' Reached only after every selected row has been updated; an error on any row skips
            ' this line.
            retValue = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one. Rows already updated before the failure are not rolled back here.
            Throw New Exception("J06021更51 " + ex.Message, ex)
        Finally
            ' Runs on success and failure alike and closes the reader that stayed open through all
            ' the updates.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return retValue
    End Function

End Class
