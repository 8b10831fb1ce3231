' Builds and applies per-insurer work data in two passes over an ODBC database reached through the
' shared _database object. H0702更11 empties HENY08WK and refills it from HENY101F11 rows for the
' class's FiscalYear and PrefectureNumber. It writes one work row per qualifying DIV, with a net
' amount combined from that DIV's row and its DIV + 30 partner. H0702更12 then joins HENY08021 to
' those work rows and copies each work row with DIV 1 to 9 into the HENY08021 columns whose
' two-digit suffix equals that DIV. Since 更12 reads only what 更11 has written, 更11 has to run
' first with the same scope.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' Turns a reader value into text for a single-quoted SQL literal: concatenating with ""
    ''' converts it to a string (Nothing becomes empty), and each ' is doubled so it stays inside
    ''' the quotes, e.g. a'b becomes a''b.
    ''' </summary>
    Private Shared Function ToSqlLiteral(ByVal value As Object) As String
        Return (value & "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Refills HENY08WK and returns True on success; it never returns False, because any failure
    ''' inside the Try is rethrown. gikbn1 chooses the insurer scope: 0 keeps only rows for
    ''' InsurerNumber, 1 keeps every insurer whose 保険者マスタ row has SEL = 1, and any other value
    ''' matches no rows, so the table is left empty.
    ''' </summary>
    Function H0702更11(ByVal gikbn1 As Integer) As Boolean

        Dim rtn_rs As OdbcDataReader = Nothing

        Dim rtn As Boolean = False
        Dim strSQL As String
        Dim insSQL As String

        ' Clears all earlier work rows, for every year and insurer, before refilling. It runs
        ' outside the Try, so an error here reaches the caller without the method-name prefix.
        _database.ExecuteSql("Delete From HENY08WK")


        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H0001 as tb1_H0001"
        strSQL = strSQL & ",tb1.H0002 as tb1_H0002"
        strSQL = strSQL & ",tb1.H0003 as tb1_H0003"
        strSQL = strSQL & ",tb1.H0004 as tb1_H0004"
        strSQL = strSQL & ",tb1.H0010 as tb1_H0010"
        strSQL = strSQL & ",tb1.H0011 as tb1_H0011"
        strSQL = strSQL & ",tb1.H0014 as tb1_H0014"
        strSQL = strSQL & ",tb1.H0017 as tb1_H0017"
        strSQL = strSQL & " from HENY101F11 as tb1"

        ' Besides the scope test, a row qualifies only with non-empty H0010, HCD from 300 to 887,
        ' DIV from 1 to 30, and a non-zero H0011 on either itself or its partner row with DIV + 30
        ' for the same year, prefecture and insurer. For example, DIV 4 with H0011 = 0 still
        ' qualifies when the DIV 34 row has H0011 = 500. gikbn1 is inlined as a literal, so the
        ' tests 0 = 0 or 1 = 1 are resolved by the database.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " &
                          " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                          " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " &
                          " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " &
                          " TCD = tb1.TCD " &
                          " and  HCD = tb1.HCD)  = 1  and   " &
                          gikbn1.ToString & "= 1)) " &
                          " and  tb1.H0010<>'' " &
                          " and  tb1.HCD between 300 and 887  and  tb1.DIV between 01 and 30  and  (tb1.H0011<>0 or ( (select H0011 from HENY101F11 where " &
                          " NENDO = tb1.NENDO " &
                          " and  TCD = tb1.TCD " &
                          " and  HCD = tb1.HCD " &
                          " and  DIV = tb1.DIV+30) <>0)) " '71 特別徴収がある者


        Try


            rtn_rs = _database.ExecuteSql2(strSQL)

            ' HasRows guards the loop, so an empty result inserts nothing and the method still
            ' returns True.
            If rtn_rs.HasRows Then
                Do Until rtn_rs.Read = False
                    ' Builds one work row per source row, keeping year, prefecture, insurer and
                    ' DIV so that H0702更12 can join the row and place it in a slot later.
                    insSQL = "insert into HENY08WK("
                    insSQL = insSQL & "  NENDO"
                    insSQL = insSQL & " ,TUKI"
                    insSQL = insSQL & " ,TCD"
                    insSQL = insSQL & " ,HCD"
                    insSQL = insSQL & " ,DIV"
                    insSQL = insSQL & " ,GYO"
                    insSQL = insSQL & " ,CHKKEY"
                    insSQL = insSQL & " ,H0001"
                    insSQL = insSQL & " ,H0002"
                    insSQL = insSQL & " ,H0003"
                    insSQL = insSQL & " ,H0004"
                    insSQL = insSQL & " ,H0040"
                    insSQL = insSQL & " ,H0042"
                    insSQL = insSQL & " ,H0043"
                    insSQL = insSQL & " ,H0044"
                    insSQL = insSQL & " ,H0045"
                    insSQL = insSQL & " ,H0047"
                    insSQL = insSQL & " ,H0048"
                    insSQL = insSQL & ")"
                    insSQL = insSQL & " values("
                    insSQL = insSQL & " '" & ToSqlLiteral(rtn_rs("tb1_NENDO")) & "'"
                    ' TUKI is not carried over; every work row gets null there.
                    insSQL = insSQL & ",null"
                    insSQL = insSQL & "," & rtn_rs("tb1_TCD").ToString
                    insSQL = insSQL & "," & rtn_rs("tb1_HCD").ToString
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_DIV")) & "'"
                    ' DIV is written twice, into DIV and into GYO, so a work row's GYO equals its
                    ' DIV. 更12 later copies GYO into the matching HGYO1xx column.
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_DIV")) & "'"
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_CHKKEY")) & "'"
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_H0001")) & "'"
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_H0002")) & "'"
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_H0003")) & "'"
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_H0004")) & "'"
                    ' The source H0010 lands in the work column H0040.
                    insSQL = insSQL & ",'" & ToSqlLiteral(rtn_rs("tb1_H0010")) & "'"
                    ' H0042 holds H0011 minus H0014 for this DIV plus the same difference read
                    ' through Refer2 from the DIV + 30 row of the same year, prefecture and
                    ' insurer. Example: DIV 5 with H0011 = 1000 and H0014 = 200, and the DIV 35
                    ' row giving 300, stores 1100.
                    insSQL = insSQL & "," & (rtn_rs("tb1_H0011") - rtn_rs("tb1_H0014") + Refer2("HENY101F11", "H0011-H0014", "NENDO = '" & ToSqlLiteral(rtn_rs("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rtn_rs("tb1_TCD") & " And " & "HCD" & " = " & rtn_rs("tb1_HCD") & " And " & "DIV" & " = " & (rtn_rs("tb1_DIV") + 30), "") + 0)
                    ' H0043, H0044 and H0045 start at zero.
                    insSQL = insSQL & ",0"
                    insSQL = insSQL & ",0"
                    insSQL = insSQL & ",0"
                    ' H0017 goes into H0047 as a quoted literal after + 0 makes it numeric. 更12
                    ' later copies it unquoted into H1046xx.
                    insSQL = insSQL & ",'" & (rtn_rs("tb1_H0017") + 0) & "'"
                    ' H0048 starts at zero.
                    insSQL = insSQL & ",0"
                    insSQL = insSQL & ");"
                    ' Each insert runs as its own statement while the reader is still open on the
                    ' select.
                    _database.ExecuteSql(insSQL)
                Loop
            End If
            rtn = True
            Return rtn
        Catch ex As Exception
            ' Prefixes the method name onto the message and keeps the original exception as
            ' InnerException, so callers can tell which pass failed.
            Throw New Exception("H0702更11 " + ex.Message, ex)
        Finally
            ' Disposes the reader on success and on failure alike. It is still Nothing if
            ' ExecuteSql2 threw before returning.
            If rtn_rs IsNot Nothing Then
                rtn_rs.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Fills the per-DIV slot columns of HENY08021 from the work rows written by H0702更11, and
    ''' returns True or throws, as that method does. gikbn1 scopes insurers the same way there: 0
    ''' for InsurerNumber only, 1 for every insurer with SEL = 1.
    ''' </summary>
    Function H0702更12(ByVal gikbn1 As Integer) As Boolean

        Dim rtn_rs As OdbcDataReader = Nothing

        Dim rtn As Boolean = False
        Dim strSQL As String
        Dim insSQL As String
        Dim updSQL As String
        ' Holds the slot number that names the target columns for the current work row.
        Dim colSuffix As Integer

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H1021 as tb1_H1021"
        strSQL = strSQL & ",tb1.H1022 as tb1_H1022"
        strSQL = strSQL & ",tb1.H1023 as tb1_H1023"
        strSQL = strSQL & ",tb1.H1031 as tb1_H1031"
        strSQL = strSQL & ",tb1.H1032 as tb1_H1032"
        strSQL = strSQL & ",tb1.H1033 as tb1_H1033"
        strSQL = strSQL & ",tb1.H100101 as tb1_H100101"
        strSQL = strSQL & ",tb1.H100102 as tb1_H100102"
        strSQL = strSQL & ",tb1.H100103 as tb1_H100103"
        strSQL = strSQL & ",tb1.H100104 as tb1_H100104"
        strSQL = strSQL & ",tb1.H100105 as tb1_H100105"
        strSQL = strSQL & ",tb1.H100106 as tb1_H100106"
        strSQL = strSQL & ",tb1.H100107 as tb1_H100107"
        strSQL = strSQL & ",tb1.H100108 as tb1_H100108"
        strSQL = strSQL & ",tb1.H100109 as tb1_H100109"
        strSQL = strSQL & ",tb1.H100201 as tb1_H100201"
        strSQL = strSQL & ",tb1.H100202 as tb1_H100202"
        strSQL = strSQL & ",tb1.H100203 as tb1_H100203"
        strSQL = strSQL & ",tb1.H100204 as tb1_H100204"
        strSQL = strSQL & ",tb1.H100205 as tb1_H100205"
        strSQL = strSQL & ",tb1.H100206 as tb1_H100206"
        strSQL = strSQL & ",tb1.H100207 as tb1_H100207"
        strSQL = strSQL & ",tb1.H100208 as tb1_H100208"
        strSQL = strSQL & ",tb1.H100209 as tb1_H100209"
        strSQL = strSQL & ",tb1.H100301 as tb1_H100301"
        strSQL = strSQL & ",tb1.H100302 as tb1_H100302"
        strSQL = strSQL & ",tb1.H100303 as tb1_H100303"
        strSQL = strSQL & ",tb1.H100304 as tb1_H100304"
        strSQL = strSQL & ",tb1.H100305 as tb1_H100305"
        strSQL = strSQL & ",tb1.H100306 as tb1_H100306"
        strSQL = strSQL & ",tb1.H100307 as tb1_H100307"
        strSQL = strSQL & ",tb1.H100308 as tb1_H100308"
        strSQL = strSQL & ",tb1.H100309 as tb1_H100309"
        strSQL = strSQL & ",tb1.H100401 as tb1_H100401"
        strSQL = strSQL & ",tb1.H100402 as tb1_H100402"
        strSQL = strSQL & ",tb1.H100403 as tb1_H100403"
        strSQL = strSQL & ",tb1.H100404 as tb1_H100404"
        strSQL = strSQL & ",tb1.H100405 as tb1_H100405"
        strSQL = strSQL & ",tb1.H100406 as tb1_H100406"
        strSQL = strSQL & ",tb1.H100407 as tb1_H100407"
        strSQL = strSQL & ",tb1.H100408 as tb1_H100408"
        strSQL = strSQL & ",tb1.H100409 as tb1_H100409"
        strSQL = strSQL & ",tb1.H104001 as tb1_H104001"
        strSQL = strSQL & ",tb1.H104002 as tb1_H104002"
        strSQL = strSQL & ",tb1.H104003 as tb1_H104003"
        strSQL = strSQL & ",tb1.H104004 as tb1_H104004"
        strSQL = strSQL & ",tb1.H104005 as tb1_H104005"
        strSQL = strSQL & ",tb1.H104006 as tb1_H104006"
        strSQL = strSQL & ",tb1.H104007 as tb1_H104007"
        strSQL = strSQL & ",tb1.H104008 as tb1_H104008"
        strSQL = strSQL & ",tb1.H104009 as tb1_H104009"
        strSQL = strSQL & ",tb1.HGYO101 as tb1_HGYO101"
        strSQL = strSQL & ",tb1.HGYO102 as tb1_HGYO102"
        strSQL = strSQL & ",tb1.HGYO103 as tb1_HGYO103"
        strSQL = strSQL & ",tb1.HGYO104 as tb1_HGYO104"
        strSQL = strSQL & ",tb1.HGYO105 as tb1_HGYO105"
        strSQL = strSQL & ",tb1.HGYO106 as tb1_HGYO106"
        strSQL = strSQL & ",tb1.HGYO107 as tb1_HGYO107"
        strSQL = strSQL & ",tb1.HGYO108 as tb1_HGYO108"
        strSQL = strSQL & ",tb1.HGYO109 as tb1_HGYO109"
        strSQL = strSQL & ",tb1.H104101 as tb1_H104101"
        strSQL = strSQL & ",tb1.H104102 as tb1_H104102"
        strSQL = strSQL & ",tb1.H104103 as tb1_H104103"
        strSQL = strSQL & ",tb1.H104104 as tb1_H104104"
        strSQL = strSQL & ",tb1.H104105 as tb1_H104105"
        strSQL = strSQL & ",tb1.H104106 as tb1_H104106"
        strSQL = strSQL & ",tb1.H104107 as tb1_H104107"
        strSQL = strSQL & ",tb1.H104108 as tb1_H104108"
        strSQL = strSQL & ",tb1.H104109 as tb1_H104109"
        strSQL = strSQL & ",tb1.H104201 as tb1_H104201"
        strSQL = strSQL & ",tb1.H104202 as tb1_H104202"
        strSQL = strSQL & ",tb1.H104203 as tb1_H104203"
        strSQL = strSQL & ",tb1.H104204 as tb1_H104204"
        strSQL = strSQL & ",tb1.H104205 as tb1_H104205"
        strSQL = strSQL & ",tb1.H104206 as tb1_H104206"
        strSQL = strSQL & ",tb1.H104207 as tb1_H104207"
        strSQL = strSQL & ",tb1.H104208 as tb1_H104208"
        strSQL = strSQL & ",tb1.H104209 as tb1_H104209"
        strSQL = strSQL & ",tb1.H104301 as tb1_H104301"
        strSQL = strSQL & ",tb1.H104302 as tb1_H104302"
        strSQL = strSQL & ",tb1.H104303 as tb1_H104303"
        strSQL = strSQL & ",tb1.H104304 as tb1_H104304"
        strSQL = strSQL & ",tb1.H104305 as tb1_H104305"
        strSQL = strSQL & ",tb1.H104306 as tb1_H104306"
        strSQL = strSQL & ",tb1.H104307 as tb1_H104307"
        strSQL = strSQL & ",tb1.H104308 as tb1_H104308"
        strSQL = strSQL & ",tb1.H104309 as tb1_H104309"
        strSQL = strSQL & ",tb1.H104601 as tb1_H104601"
        strSQL = strSQL & ",tb1.H104602 as tb1_H104602"
        strSQL = strSQL & ",tb1.H104603 as tb1_H104603"
        strSQL = strSQL & ",tb1.H104604 as tb1_H104604"
        strSQL = strSQL & ",tb1.H104605 as tb1_H104605"
        strSQL = strSQL & ",tb1.H104606 as tb1_H104606"
        strSQL = strSQL & ",tb1.H104607 as tb1_H104607"
        strSQL = strSQL & ",tb1.H104608 as tb1_H104608"
        strSQL = strSQL & ",tb1.H104609 as tb1_H104609"
        strSQL = strSQL & ",tb1.H104701 as tb1_H104701"
        strSQL = strSQL & ",tb1.H104702 as tb1_H104702"
        strSQL = strSQL & ",tb1.H104703 as tb1_H104703"
        strSQL = strSQL & ",tb1.H104704 as tb1_H104704"
        strSQL = strSQL & ",tb1.H104705 as tb1_H104705"
        strSQL = strSQL & ",tb1.H104706 as tb1_H104706"
        strSQL = strSQL & ",tb1.H104707 as tb1_H104707"
        strSQL = strSQL & ",tb1.H104708 as tb1_H104708"
        strSQL = strSQL & ",tb1.H104709 as tb1_H104709"
        strSQL = strSQL & ",tb1.H1171 as tb1_H1171"
        strSQL = strSQL & ",tb1.H1173 as tb1_H1173"
        strSQL = strSQL & ",tb1.H1177 as tb1_H1177"
        strSQL = strSQL & ",tb1.H1181 as tb1_H1181"
        strSQL = strSQL & ",tb1.H1183 as tb1_H1183"
        strSQL = strSQL & ",tb1.H1187 as tb1_H1187"
        strSQL = strSQL & ",tb2.DIV as tb2_DIV"
        strSQL = strSQL & ",tb2.H0001 as tb2_H0001"
        strSQL = strSQL & ",tb2.H0002 as tb2_H0002"
        strSQL = strSQL & ",tb2.H0003 as tb2_H0003"
        strSQL = strSQL & ",tb2.H0004 as tb2_H0004"
        strSQL = strSQL & ",tb2.H0040 as tb2_H0040"
        strSQL = strSQL & ",tb2.GYO as tb2_GYO"
        strSQL = strSQL & ",tb2.H0042 as tb2_H0042"
        strSQL = strSQL & ",tb2.H0047 as tb2_H0047"
        strSQL = strSQL & " from HENY08021 as tb1"
        ' The join pairs each HENY08021 row with every work row of the same year, prefecture and
        ' insurer. One HENY08021 row therefore comes back once per qualifying DIV and is updated
        ' that many times, each time in a different slot.
        strSQL = strSQL & " inner join HENY08WK as tb2" &
                          " on tb1.NENDO =  tb2.NENDO" &
                          " and tb1.TCD =  tb2.TCD" &
                          " and tb1.HCD =  tb2.HCD"
        ' The scope test mirrors H0702更11, and the join conditions are repeated in the where
        ' clause. tb2.DIV <= 9 leaves out work rows for DIV 10 to 30, since the HENY08021 column
        ' groups read here run only from 01 to 09.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " &
                          " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                          " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " &
                          " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " &
                          " TCD = tb1.TCD " &
                          " and  HCD = tb1.HCD)  = 1  and   " &
                          gikbn1.ToString & "= 1))" &
                          " and  tb1.NENDO = tb2.NENDO " &
                          " and  tb1.TCD = tb2.TCD " &
                          " and  tb1.HCD = tb2.HCD" &
                          " and tb2.DIV <= 9"


        Try


            rtn_rs = _database.ExecuteSql2(strSQL)

            ' An empty join updates nothing and still returns True.
            If rtn_rs.HasRows Then
                Do Until rtn_rs.Read = False
                    ' Scalar columns from tb1 are written back with the values just read for that
                    ' row, so only the slot columns named below take new values.
                    updSQL = "UPDATE HENY08021 SET "
                    updSQL = updSQL & " NENDO =  '" & ToSqlLiteral(rtn_rs("tb1_NENDO")) & "'"
                    updSQL = updSQL & ",TCD =  " & rtn_rs("tb1_TCD")
                    updSQL = updSQL & ",HCD =  " & rtn_rs("tb1_HCD")
                    updSQL = updSQL & ",DIV =  " & rtn_rs("tb1_DIV")
                    updSQL = updSQL & ",CHKKEY =  '" & ToSqlLiteral(rtn_rs("tb1_CHKKEY")) & "'"
                    updSQL = updSQL & ",H1021 =  " & rtn_rs("tb1_H1021")
                    updSQL = updSQL & ",H1022 =  " & rtn_rs("tb1_H1022")
                    updSQL = updSQL & ",H1023 =  " & rtn_rs("tb1_H1023")
                    updSQL = updSQL & ",H1031 =  " & rtn_rs("tb1_H1031")
                    updSQL = updSQL & ",H1032 =  " & rtn_rs("tb1_H1032")
                    updSQL = updSQL & ",H1033 =  " & rtn_rs("tb1_H1033")
                    ' colSuffix holds the work row's DIV, which is always 1 to 9 here because of
                    ' the filter above.
                    colSuffix = rtn_rs("tb2_DIV")
                    ' Target names join a group prefix to the two-digit DIV. DIV 3 gives "03", so
                    ' H0001 goes to H100103, H0040 to H104003, GYO to HGYO103, H0042 to H104103
                    ' and H0047 to H104603. Text values are quoted, while GYO, H0042 and H0047 are
                    ' written as bare numbers.
                    updSQL = updSQL & ",H1001" & colSuffix.ToString("d2") & "='" & ToSqlLiteral(rtn_rs("tb2_H0001")) & "'"
                    updSQL = updSQL & ",H1002" & colSuffix.ToString("d2") & "='" & ToSqlLiteral(rtn_rs("tb2_H0002")) & "'"
                    updSQL = updSQL & ",H1003" & colSuffix.ToString("d2") & "='" & ToSqlLiteral(rtn_rs("tb2_H0003")) & "'"
                    updSQL = updSQL & ",H1004" & colSuffix.ToString("d2") & "='" & ToSqlLiteral(rtn_rs("tb2_H0004")) & "'"
                    updSQL = updSQL & ",H1040" & colSuffix.ToString("d2") & "='" & ToSqlLiteral(rtn_rs("tb2_H0040")) & "'"
                    updSQL = updSQL & ",HGYO1" & colSuffix.ToString("d2") & "=" & rtn_rs("tb2_GYO")
                    updSQL = updSQL & ",H1041" & colSuffix.ToString("d2") & "=" & rtn_rs("tb2_H0042")
                    updSQL = updSQL & ",H1046" & colSuffix.ToString("d2") & "=" & rtn_rs("tb2_H0047")
                    updSQL = updSQL & ",H1171 =  " & rtn_rs("tb1_H1171")
                    updSQL = updSQL & ",H1173 =  " & rtn_rs("tb1_H1173")
                    updSQL = updSQL & ",H1177 =  " & rtn_rs("tb1_H1177")
                    updSQL = updSQL & ",H1181 =  " & rtn_rs("tb1_H1181")
                    updSQL = updSQL & ",H1183 =  " & rtn_rs("tb1_H1183")
                    updSQL = updSQL & ",H1187 =  " & rtn_rs("tb1_H1187")
                    ' PKSEQ pins the update to the exact row read, even when that row is updated
                    ' again for another DIV.
                    updSQL = updSQL & " where PKSEQ = " & rtn_rs("tb1_PKSEQ") & ";"


                    ' Each update runs as its own statement while the reader is still open on the
                    ' join.
                    _database.ExecuteSql(updSQL)
                Loop
            End If
            rtn = True
            Return rtn
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException,
            ' matching H0702更11.
            Throw New Exception("H0702更12 " + ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If rtn_rs IsNot Nothing Then
                rtn_rs.Dispose()
            End If
        End Try

    End Function

End Class
