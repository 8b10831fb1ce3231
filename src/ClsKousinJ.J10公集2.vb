' Recomputes the summary columns of each JISY11公 row for the current FiscalYear and
' PrefectureNumber whose HCD is 999. An outer reader lists the matching PKSEQ keys. For each key,
' the figures are gathered through Refer2 from JISY10公, JISY10A公, JISY10B公 and JISY07001C公 for
' InsurerNumber, percentage shares are taken and rounded down through _common.Round, and one
' UPDATE writes them back to that key. FiscalYear, PrefectureNumber and InsurerNumber are read
' from the class on every lookup, so they must be set before the call.
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' J10公集2更新
    ''' </summary>
    Public Function J10公集2() As Boolean
        ' dr stays open over the whole loop and supplies the key for both the per-row SELECT and
        ' the UPDATE; tdr is reassigned for each key.
        Dim dr As Odbc.OdbcDataReader = Nothing    'データリーダー
        Dim tdr As Odbc.OdbcDataReader = Nothing
        ' The False result is never returned: either the loop completes and True is set, or the
        ' Catch rethrows. A caller therefore sees True or an exception.
        J10公集2 = False

        Dim sSql As String = "select "
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        sSql += " from JISY11公 as tb1"
        ' Values are concatenated straight into the SQL text, with FiscalYear quoted as a string
        ' and PrefectureNumber left unquoted as a number.
        sSql += "  where tb1.NENDO =  '" & FiscalYear & "'   and " &
                                    " tb1.TCD =  " & PrefectureNumber.ToString & "  and " &
                                    " tb1.HCD = 999 "

        Try
            dr = _database.ExecuteSql2(sSql)

            ' When no row matches, the loop is skipped and the function still returns True.
            If dr.HasRows Then
                Do While dr.Read()
                    sSql = "select "
                    sSql += " tb1.NENDO as tb1_NENDO"
                    sSql += ",tb1.TUKI as tb1_TUKI"
                    sSql += ",tb1.TCD as tb1_TCD"
                    sSql += ",tb1.HCD as tb1_HCD"
                    sSql += ",tb1.DIV as tb1_DIV"
                    sSql += ",tb1.CHKKEY as tb1_CHKKEY"
                    sSql += ",tb1.J0011 as tb1_J0011"
                    sSql += ",tb1.J0021 as tb1_J0021"
                    sSql += ",tb1.J0031 as tb1_J0031"
                    sSql += ",tb1.J0041 as tb1_J0041"
                    sSql += ",tb1.J0042 as tb1_J0042"
                    sSql += ",tb1.J0051 as tb1_J0051"
                    sSql += ",tb1.J0052 as tb1_J0052"
                    sSql += ",tb1.J0061 as tb1_J0061"
                    sSql += ",tb1.J0062 as tb1_J0062"
                    sSql += ",tb1.J0081 as tb1_J0081"
                    sSql += ",tb1.J0091 as tb1_J0091"
                    sSql += ",tb1.J0092 as tb1_J0092"
                    sSql += ",tb1.J0141 as tb1_J0141"
                    sSql += ",tb1.J0142 as tb1_J0142"
                    sSql += ",tb1.J0151 as tb1_J0151"
                    sSql += ",tb1.J0152 as tb1_J0152"
                    sSql += ",tb1.J0101 as tb1_J0101"
                    sSql += ",tb1.J0102 as tb1_J0102"
                    sSql += ",tb1.J0111 as tb1_J0111"
                    sSql += ",tb1.J0112 as tb1_J0112"
                    sSql += ",tb1.J0161 as tb1_J0161"
                    sSql += ",tb1.J0162 as tb1_J0162"
                    sSql += ",tb1.J0191 as tb1_J0191"
                    sSql += ",tb1.J0192 as tb1_J0192"
                    sSql += ",tb1.J0171 as tb1_J0171"
                    sSql += ",tb1.J0172 as tb1_J0172"
                    sSql += ",tb1.J0121 as tb1_J0121"
                    sSql += ",tb1.J0122 as tb1_J0122"
                    sSql += ",tb1.J0131 as tb1_J0131"
                    sSql += ",tb1.J0132 as tb1_J0132"
                    sSql += ",tb1.J0201 as tb1_J0201"
                    sSql += ",tb1.J0202 as tb1_J0202"
                    sSql += ",tb1.J0301 as tb1_J0301"
                    sSql += ",tb1.J0302 as tb1_J0302"
                    sSql += ",tb1.SEL as tb1_SEL"
                    sSql += ",tb1.CDATE as tb1_CDATE"
                    sSql += " from JISY11公 as tb1"
                    sSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    tdr = _database.ExecuteSql2(sSql)
                    tdr.Read()

                    ' wJ0041 is a signed total. J0533 for DIV 00 and 01 is added, while DIV 02 and
                    ' 03, the A and B tables and J0082 for DIV 00 are subtracted. The JISY07001C公
                    ' expression, itself signed, is then added. These lookups filter on
                    ' InsurerNumber, not on the 999 used to pick the rows being updated.
                    Dim wJ0041 As Decimal = Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 00", "") +
                                 Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 01", "") -
                                 Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 02", "") -
                                 Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 03", "") -
                                 Refer2("JISY10A公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "") -
                                 Refer2("JISY10B公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "") -
                                 Refer2("JISY10公", "J0082", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 00", "") +
                                 Refer2("JISY07001C公", "-J5323-J5303+J5313", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")


                    ' Worked example: wJ0041 = 1005 gives 1005 * 32 / 100 = 321.6, which is
                    ' rounded down to 321 at zero places. The same 32 percent pattern is used for
                    ' J0092, J0102, J0122, J0162, J0192 and J0302. J0052 and J0152 use 40 percent,
                    ' J0142 uses 36 and J0202 uses 34.
                    Dim wJ0042 As Decimal = _common.Round(wJ0041 * 32 / 100, 0, enmRoundType.ROUND_DOWN)

                    Dim wJ0051 As Decimal = Refer2("JISY10公", "J0071", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 00", "") +
                                 Refer2("JISY10公", "J0071", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 01", "")
                    Dim wJ0052 As Decimal = _common.Round(wJ0051 * 40 / 100, 0, enmRoundType.ROUND_DOWN)

                    Dim wJ0091 As Decimal = Refer2("JISY07001C公", "J5211", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0092 As Decimal = _common.Round(wJ0091 * 32 / 100, 0, enmRoundType.ROUND_DOWN)

                    ' The A and B amounts and, below, the DIV 02 and 03 amounts were subtracted
                    ' from wJ0041, so each is kept here as its own pair with its own rate.
                    Dim wJ0141 As Decimal = Refer2("JISY10A公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0142 As Decimal = _common.Round(wJ0141 * 36 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim wJ0151 As Decimal = Refer2("JISY10B公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0152 As Decimal = _common.Round(wJ0151 * 40 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim wJ0101 As Decimal = Refer2("JISY07001C公", "J5225", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0102 As Decimal = _common.Round(wJ0101 * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' J0112 reuses the rounded J0102 share, and the UPDATE writes wJ0101 into
                    ' J0111, so the 0111 pair mirrors the 0101 pair.
                    Dim wJ0112 As Decimal = wJ0102
                    Dim wJ0161 As Decimal = Refer2("JISY07001C公", "J5241-J5331", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0162 As Decimal = _common.Round(wJ0161 * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim wJ0191 As Decimal = Refer2("JISY07001C公", "J5252-J5332", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0192 As Decimal = _common.Round(wJ0191 * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' J0172 sums two shares that are already rounded, not a share of the summed
                    ' bases. With wJ0161 = 5 and wJ0191 = 5, each share is 1.6, rounded down to 1,
                    ' giving 2. A share of the combined 10 would be 3.2, which gives 3. J0132
                    ' below is built the same way.
                    Dim wJ0172 As Decimal = wJ0162 + wJ0192
                    Dim wJ0121 As Decimal = Refer2("JISY07001C公", "J5212", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber), "")
                    Dim wJ0122 As Decimal = _common.Round(wJ0121 * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim wJ0132 As Decimal = wJ0092 + wJ0122
                    Dim wJ0201 As Decimal = Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 02", "") +
                                 Refer2("JISY10公", "J0533", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 03", "")
                    Dim wJ0202 As Decimal = _common.Round(wJ0201 * 34 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim wJ0301 As Decimal = Refer2("JISY10公", "J0561", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 00", "") +
                                 Refer2("JISY10公", "J0561", "NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & " And DIV = 01", "")

                    ' J0011 totals the rounded shares of the seven groups, while J0021 is only the
                    ' 40 percent share of J0051, so J0031 splits into these two parts.
                    Dim wJ0011 As Decimal = wJ0042 + wJ0202 + wJ0142 + wJ0152 + wJ0112 + wJ0172 + wJ0132
                    Dim wJ0021 As Decimal = wJ0052

                    sSql = "UPDATE JISY11公 SET "
                    sSql += " J0011 =  " & wJ0011
                    sSql += ",J0021 =  " & wJ0021
                    ' In Visual Basic, + binds tighter than &, so the sum is worked out as a
                    ' Decimal before it is appended as text. J0061, J0062, J0131 and J0171 rely on
                    ' the same order.
                    sSql += ",J0031 =  " & wJ0011 + wJ0021
                    sSql += ",J0041 =  " & wJ0041
                    sSql += ",J0042 =  " & wJ0042
                    sSql += ",J0051 =  " & wJ0051
                    sSql += ",J0052 =  " & wJ0052
                    ' J0061 and J0062 total the base and the share of the same five pairs (0041,
                    ' 0201, 0141, 0151 and 0051), so each share in J0062 lines up with its base in
                    ' J0061.
                    sSql += ",J0061 =  " & wJ0041 + wJ0201 + wJ0141 + wJ0151 + wJ0051
                    sSql += ",J0062 =  " & wJ0042 + wJ0202 + wJ0142 + wJ0152 + wJ0052
                    sSql += ",J0091 =  " & wJ0091
                    sSql += ",J0092 =  " & wJ0092
                    sSql += ",J0141 =  " & wJ0141
                    sSql += ",J0142 =  " & wJ0142
                    sSql += ",J0151 =  " & wJ0151
                    sSql += ",J0152 =  " & wJ0152
                    sSql += ",J0101 =  " & wJ0101
                    sSql += ",J0102 =  " & wJ0102
                    sSql += ",J0111 =  " & wJ0101
                    sSql += ",J0112 =  " & wJ0112
                    sSql += ",J0161 =  " & wJ0161
                    sSql += ",J0162 =  " & wJ0162
                    sSql += ",J0191 =  " & wJ0191
                    sSql += ",J0192 =  " & wJ0192
                    sSql += ",J0171 =  " & wJ0161 + wJ0191
                    sSql += ",J0172 =  " & wJ0172
                    sSql += ",J0121 =  " & wJ0121
                    sSql += ",J0122 =  " & wJ0122
                    sSql += ",J0131 =  " & wJ0091 + wJ0121
                    sSql += ",J0132 =  " & wJ0132
                    sSql += ",J0201 =  " & wJ0201
                    sSql += ",J0202 =  " & wJ0202
                    sSql += ",J0301 =  " & wJ0301
                    ' J0302 is only computed inline here, so any other use of this share must
                    ' repeat the rounding.
                    sSql += ",J0302 =  " & _common.Round(wJ0301 * 32 / 100, 0, enmRoundType.ROUND_DOWN)


                    ' tdr is released before the next pass reassigns it; the Finally block handles
                    ' only the reader left open when the loop exits.
                    tdr.Dispose()
                    ' The WHERE clause is appended last so the UPDATE touches only the row the
                    ' outer reader currently points at.
                    sSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs immediately, before dr advances to the next key.
                    _database.ExecuteSql(sSql)

                Loop
            End If
            J10公集2 = True
        Catch oExcept As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can see which update step failed.
            Throw New Exception("J10公集2 " + oExcept.Message, oExcept)
        Finally
            ' Both readers are released whether the loop finishes or fails.
            If tdr IsNot Nothing Then tdr.Dispose()
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function


End Class
