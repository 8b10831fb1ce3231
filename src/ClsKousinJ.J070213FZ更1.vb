' Recalculates the JISY08KF721 rows with KBN '7213Z' for the current FiscalYear and
' PrefectureNumber, and writes the results back. One ODBC reader returns the candidate rows. For
' each row, the rate J0017 is taken from the JISY08F21F record with the same NENDO, TCD, HCD and
' DIV. J0018 and a DIV-dependent J0019 are derived from it, and a single UPDATE keyed on PKSEQ
' stores them along with J0001–J0004 and J0010 copied from that record. FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _common are class members shared with the rest of
' ClsKousinJ.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every selected row has been updated, including when nothing matches. Any
    ''' failure is rethrown with the method name prefixed, so False never reaches a caller.
    ''' </summary>
    Public Function J070213FZ更1(gikbn1 As Integer) As Boolean
        Dim tbl As OdbcDataReader = Nothing
        J070213FZ更1 = False

        Dim strSQL As String
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.KBN as tb1_KBN"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"

        strSQL = strSQL & " from JISY08KF721 as tb1"
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' gikbn1 is inlined as a literal so the database chooses the branch. With 0 the text reads
        ' "0 = 0" and only InsurerNumber's rows match. With 1 it reads "1= 1" and every insurer
        ' whose 保険者マスタ row has SEL = 1 matches. Any other value matches neither branch, so nothing
        ' is updated.
        strSQL = strSQL & " and   " & gikbn1.ToString & " = 0)"
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD)  = 1 " _
            & " and   " & gikbn1.ToString & "= 1))"

        ' The HCD range and the KBN filter apply to both gikbn1 branches.
        strSQL = strSQL & "  and  tb1.HCD between 300 and 887 "

        strSQL = strSQL & " and  tb1.KBN = '7213Z' "
        Try
            tbl = _database.ExecuteSql2(strSQL)
            If tbl.HasRows Then
                While tbl.Read
                    Dim tbl_NENDO As Date = tbl("tb1_NENDO")
                    Dim tbl_J0011 As Decimal = tbl("tb1_J0011")
                    Dim tbl_J0012 As Decimal = tbl("tb1_J0012")
                    Dim tbl_J0014 As Decimal = tbl("tb1_J0014")
                    Dim tbl_J0015 As Decimal = tbl("tb1_J0015")
                    Dim tbl_J0016 As Decimal = tbl("tb1_J0016")
                    ' Rounded to 4 places. The same value feeds J0018 and J0020 and is written
                    ' back as J0017.
                    Dim J0017 As Decimal = _common.Round(Refer2("JISY08F21F", "J0017", _
                         "NENDO = '" & tbl("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & tbl("tb1_TCD") & _
                        " And " & "HCD" & " = " & tbl("tb1_HCD") & _
                        " And " & "DIV" & " = " & tbl("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    ' For example, J0011 1000, J0014 200 and J0017 0.1234 give 800 × 0.1234 =
                    ' 98.72 before rounding to 0 places with ROUND_DOWN.
                    Dim tbl_J0018 As Decimal = _common.Round((tbl_J0011 - tbl_J0014) * J0017, 0, enmRoundType.ROUND_DOWN)

                    Dim tbl_J0019 As Decimal
                    ' Guards the division on the next line. When J0011 equals J0014 the ratio has
                    ' no denominator, so the value starts at 0.
                    If tbl_J0011 - tbl_J0014 = 0 Then
                        tbl_J0019 = 0
                    Else
                        ' The ratio (ROUND_DOWN of difference × 8 / 10, plus J0016) / difference
                        ' is rounded to 8 places, scaled by J0018, then rounded to 0 places. For
                        ' example, a difference of 800 and J0016 of 60 give (640 + 60) / 800 =
                        ' 0.875.
                        tbl_J0019 = _common.Round((_common.Round((_common.Round(((tbl_J0011 - tbl_J0014) * 8) / 10, 0, enmRoundType.ROUND_DOWN) + tbl_J0016) / (tbl_J0011 - tbl_J0014), 8, enmRoundType.ROUND_OFF)) * tbl_J0018, 0, enmRoundType.ROUND_DOWN)
                    End If

                    Dim tbl_J0020 As Decimal = _common.Round((tbl_J0012) * J0017, 0, enmRoundType.ROUND_DOWN)

                    Dim K1013 As Decimal = _common.Round(Refer2("基礎率", "率", _
                        "年度 = '" & tbl_NENDO & "' And " & _
                        "区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Two separately rounded parts are summed. For example, J0018 98 and K1013 0.1
                    ' give ROUND_DOWN(78.4) plus ROUND_DOWN(9.8).
                    Dim tbl_J0021 As Decimal = (_common.Round(tbl_J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN)) + (_common.Round(tbl_J0018 * K1013, 0, enmRoundType.ROUND_DOWN))

                    ' DIV is compared as a string, so two-digit codes order as numbers would.
                    ' "01"–"15" take J0021, "16"–"30" keep the line-70 result, and any other code
                    ' takes J0020.
                    Select Case True
                        Case tbl("tb1_DIV") >= "01" And tbl("tb1_DIV") <= "15" '老人医療以外
                            tbl_J0019 = tbl_J0021
                        Case tbl("tb1_DIV") >= "16" And tbl("tb1_DIV") <= "30" '老人医療
                            tbl_J0019 = tbl_J0019
                        Case Else
                            tbl_J0019 = tbl_J0020
                    End Select

                    strSQL = "UPDATE JISY08KF721 SET "
                    ' Text columns are copied from the matching JISY08F21F row, with single quotes
                    ' doubled so the values stay valid SQL literals.
                    strSQL = strSQL & " J0001 = " & " '" & Replace(Refer("JISY08F21F", "J0001", _
                         "NENDO = '" & tbl("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & tbl("tb1_TCD") & _
                        " And " & "HCD" & " = " & tbl("tb1_HCD") & _
                        " And " & "DIV" & " = " & tbl("tb1_DIV"), ""), "'", "''") & "'"

                    strSQL = strSQL & ",J0002 = " & " '" & Replace(Refer("JISY08F21F", "J0002", _
                         "NENDO = '" & tbl("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & tbl("tb1_TCD") & _
                        " And " & "HCD" & " = " & tbl("tb1_HCD") & _
                        " And " & "DIV" & " = " & tbl("tb1_DIV"), ""), "'", "''") & "'"

                    strSQL = strSQL & ",J0003 = " & " '" & Replace(Refer("JISY08F21F", "J0003", _
                         "NENDO = '" & tbl("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & tbl("tb1_TCD") & _
                        " And " & "HCD" & " = " & tbl("tb1_HCD") & _
                        " And " & "DIV" & " = " & tbl("tb1_DIV"), ""), "'", "''") & "'"

                    strSQL = strSQL & ",J0004 = " & " '" & Replace(Refer("JISY08F21F", "J0004", _
                         "NENDO = '" & tbl("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & tbl("tb1_TCD") & _
                        " And " & "HCD" & " = " & tbl("tb1_HCD") & _
                        " And " & "DIV" & " = " & tbl("tb1_DIV"), ""), "'", "''") & "'"

                    strSQL = strSQL & ",J0010 = " & " '" & Replace(Refer("JISY08F21F", "J0010", _
                         "NENDO = '" & tbl("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & tbl("tb1_TCD") & _
                        " And " & "HCD" & " = " & tbl("tb1_HCD") & _
                        " And " & "DIV" & " = " & tbl("tb1_DIV"), ""), "'", "''") & "'"

                    'その他管理費
                    strSQL = strSQL & ",J0013 = " & " " & (tbl_J0011 - tbl_J0012 - tbl_J0014 - tbl_J0015)

                    ' Numeric values are appended without quotes.
                    strSQL = strSQL & ",J0017 = " & " " & J0017
                    '保険対象　その他管理費
                    strSQL = strSQL & ",J0018 = " & " " & tbl_J0018
                    '保険請求額
                    strSQL = strSQL & ",J0019 = " & " " & tbl_J0019

                    ' PKSEQ limits each UPDATE to the row just read.
                    strSQL = strSQL + " where PKSEQ = " & tbl("tb1_PKSEQ") & ";"
                    ' One UPDATE runs per row while the reader is still open.
                    _database.ExecuteSql(strSQL)
                End While
            End If

            J070213FZ更1 = True
        Catch ex As Exception
            Throw New Exception("J070213FZ更1 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released before the exception
            ' propagates.
            If tbl IsNot Nothing Then tbl.Dispose()
        End Try
    End Function
End Class
