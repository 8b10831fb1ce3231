' Fills the code and rate columns of the HENY09F21 rows that match FiscalYear, PrefectureNumber
' and InsurerNumber. A select collects those rows, and each row's DIV picks a column of 地単コード
' through Refer. That code becomes H0001, and three two-character slices of it become H0002 to
' H0004. The code also keys a Refer2 lookup of 調整率 in 附表事業名, which is rounded into H0017. Each row
' is written back by its own UPDATE on PKSEQ while the reader is still open, and any failure is
' rethrown with the method name in front.
Imports System.Web.HttpServerUtility
Imports System
Imports System.Web
Imports Microsoft.Owin.Security
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.VisualBasic
Imports System.Security.Claims
Imports System.Web.UI

Partial Public Class ClsKousinH

    '終了プロセス p.169
    '添付資料の09を更新
    Public Function H082F更T() As Boolean
        ' Declared outside the Try so that the Finally block can dispose it, whichever path the
        ' method leaves by.
        Dim R1 As System.Data.Odbc.OdbcDataReader = Nothing

        Dim S As String
        ' Holds the current row's code so that the slices and the 調整率 lookup can reuse it; it is
        ' set again on every row.
        Dim TID As String
        ' Passed to _commonHelper.Round together with enmRoundType.ROUND_OFF when H0017 is
        ' written.
        Const RoundDef As Integer = 4 '2020/09/29

        '添付資料の09を更新
        S = "select "
        ' Each column is aliased with a tb1_ prefix, and the loop reads the row only through these
        ' aliases, so a renamed alias must also be renamed in every R1(...) call below.
        S &= " tb1.PKSEQ as tb1_PKSEQ"
        S &= ",tb1.H0001 as tb1_H0001"
        S &= ",tb1.DIV as tb1_DIV"
        S &= ",tb1.NENDO as tb1_NENDO"
        S &= ",tb1.TCD as tb1_TCD"
        S &= ",tb1.HCD as tb1_HCD"
        S &= ",tb1.H0002 as tb1_H0002"
        S &= ",tb1.H0003 as tb1_H0003"
        S &= ",tb1.H0004 as tb1_H0004"
        S &= ",tb1.H0017 as tb1_H0017"
        S &= " from HENY09F21 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are put in unquoted as numbers; the
        ' Refer filters built below keep the same quoting.
        S &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        S &= " and  tb1.TCD =  " & PrefectureNumber.ToString
        S &= "  and  tb1.HCD =  " & InsurerNumber.ToString

        Try
            R1 = _database.ExecuteSql2(S)
            ' With no matching rows nothing is updated, and the method still returns True.
            If R1.HasRows Then
                ' The subtraction on DIV turns the text into a number and drops the leading zero,
                ' so DIV "05" gives 5 and reads CD15, and DIV "33" gives 33 − 30 = 3 and reads
                ' CD13.
                While R1.Read
                    ' DIV is compared as text, so it must be two digits with a leading zero. Rows
                    ' 01–15 and 31–45 read CD1, and rows 16–30 and 46–60 read CD2, each numbered by
                    ' DIV less the offset, e.g. DIV 17 reads CD22. Any other DIV gives an empty code.
                    TID = If(R1("tb1_DIV") >= "01" And R1("tb1_DIV") <= "15",
                            Refer("地単コード", "CD1" & (R1("tb1_DIV") - 0),
                            "NENDO = '" & R1("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & R1("tb1_TCD") &
                            " And " & "HCD" & " = " & R1("tb1_HCD") &
                            " And " & "HJKBN" & " = " & "1" &
                            " And " & "DIV" & " = " & "2", ""
                            ),
                        If(R1("tb1_DIV") >= "16" And R1("tb1_DIV") <= "30",
                            Refer("地単コード", "CD2" & (R1("tb1_DIV") - 15),
                            "NENDO = '" & R1("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & R1("tb1_TCD") &
                            " And " & "HCD" & " = " & R1("tb1_HCD") &
                            " And " & "HJKBN" & " = " & "1" &
                            " And " & "DIV" & " = " & "2", ""
                            ),
                        If(R1("tb1_DIV") >= "31" And R1("tb1_DIV") <= "45",
                            Refer("地単コード", "CD1" & (R1("tb1_DIV") - 30),
                            "NENDO = '" & R1("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & R1("tb1_TCD") &
                            " And " & "HCD" & " = " & R1("tb1_HCD") &
                            " And " & "HJKBN" & " = " & "1" &
                            " And " & "DIV" & " = " & "2", ""
                            ),
                        If(R1("tb1_DIV") >= "46" And R1("tb1_DIV") <= "60",
                        Refer("地単コード", "CD2" & (R1("tb1_DIV") - 45),
                        "NENDO = '" & R1("tb1_NENDO") & "'" &
                        " And " & "TCD" & " = " & R1("tb1_TCD") &
                        " And " & "HCD" & " = " & R1("tb1_HCD") &
                        " And " & "HJKBN" & " = " & "1" &
                        " And " & "DIV" & " = " & "2", ""
                        ), ""))))

                    ' One UPDATE is built and run for each row, not one statement for the whole
                    ' set.
                    S = "UPDATE HENY09F21 SET "
                    ' H0001 gets the same code as TID, worked out again by the same nested lookup,
                    ' with single quotes doubled for the SQL literal.
                    S &= " H0001 =  '" & Replace(If(R1("tb1_DIV") >= "01" And R1("tb1_DIV") <= "15",
                        Refer("地単コード", "CD1" & (R1("tb1_DIV") - 0),
                        "NENDO = '" & R1("tb1_NENDO") & "'" &
                        " And " & "TCD" & " = " & R1("tb1_TCD") &
                        " And " & "HCD" & " = " & R1("tb1_HCD") &
                        " And " & "HJKBN" & " = " & "1" &
                        " And " & "DIV" & " = " & "2", ""
                        ),
                    If(R1("tb1_DIV") >= "16" And R1("tb1_DIV") <= "30",
                        Refer("地単コード", "CD2" & (R1("tb1_DIV") - 15),
                        "NENDO = '" & R1("tb1_NENDO") & "'" &
                        " And " & "TCD" & " = " & R1("tb1_TCD") &
                        " And " & "HCD" & " = " & R1("tb1_HCD") &
                        " And " & "HJKBN" & " = " & "1" &
                        " And " & "DIV" & " = " & "2", ""
                        ),
                    If(R1("tb1_DIV") >= "31" And R1("tb1_DIV") <= "45",
                        Refer("地単コード", "CD1" & (R1("tb1_DIV") - 30),
                        "NENDO = '" & R1("tb1_NENDO") & "'" &
                        " And " & "TCD" & " = " & R1("tb1_TCD") &
                        " And " & "HCD" & " = " & R1("tb1_HCD") &
                        " And " & "HJKBN" & " = " & "1" &
                        " And " & "DIV" & " = " & "2", ""
                        ),
                    If(R1("tb1_DIV") >= "46" And R1("tb1_DIV") <= "60",
                    Refer("地単コード", "CD2" & (R1("tb1_DIV") - 45),
                    "NENDO = '" & R1("tb1_NENDO") & "'" &
                    " And " & "TCD" & " = " & R1("tb1_TCD") &
                    " And " & "HCD" & " = " & R1("tb1_HCD") &
                    " And " & "HJKBN" & " = " & "1" &
                    " And " & "DIV" & " = " & "2", ""
                    ), "")))), "'", "''") & "'"

                    ' The first character is skipped. For example, "abcdefg" gives "bc", "de"
                    ' and "fg". An empty or shorter code gives shorter or empty parts.
                    S &= ",H0002 =  '" & Replace(Mid(TID, 2, 2), "'", "''") & "'"
                    S &= ",H0003 =  '" & Replace(Mid(TID, 4, 2), "'", "''") & "'"
                    S &= ",H0004 =  '" & Replace(Mid(TID, 6, 2), "'", "''") & "'"
                    ' The 調整率 lookup is filtered by the row's NENDO, by 区分 = 1 and by CD equal to
                    ' TID as text; its result is rounded and put into the statement without
                    ' quotes.
                    S &= ",H0017 =  " & _commonHelper.Round(Refer2("附表事業名", "調整率",
                                                "NENDO = '" & R1("tb1_NENDO") & "'" &
                                                " And " & "区分" & " = " & "1" &
                                                " And " & "CD" & " = " & "'" & TID & "'", ""
                                                ), RoundDef, enmRoundType.ROUND_OFF)


                    ' The statement is keyed on the PKSEQ of the row just read.
                    S += " where PKSEQ = " & R1("tb1_PKSEQ") & ";"

                    ' Runs while R1 is still open on the selected rows.
                    _database.ExecuteSql(S)
                End While
            End If

            ' Reached only after every row has been updated without an exception.
            Return True

        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' the inner exception, so callers can see where the failure arose.
            Throw New Exception("H082F更T " & ex.Message, ex)
        Finally
            ' Disposing here closes the reader both after success and after a rethrown error.
            If R1 IsNot Nothing Then
                R1.Dispose()
            End If
        End Try

    End Function


End Class
