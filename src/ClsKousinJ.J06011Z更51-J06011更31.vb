Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Totals the nine per-slot amounts of each selected DIV 2 row into J2201 and J2205. The slots
    ''' hold whatever J06011Z更22 and J06011Z更23 last wrote, so the totals are only current when this
    ''' runs after them. gikbn1 selects insurers as in those methods: 0 means InsurerNumber alone, 1
    ''' means every insurer whose master row has SEL = 1.
    ''' </summary>
    Public Function J06011Z更51(gikbn1 As Integer) As Boolean
        Dim dbRecha As OdbcDataReader = Nothing
        J06011Z更51 = False
        Dim SqlS As String = ""
        SqlS = "select "
        SqlS = SqlS & " tb1.PKSEQ as tb1_PKSEQ"
        SqlS = SqlS & ",tb1.NENDO as tb1_NENDO"
        SqlS = SqlS & ",tb1.TUKI as tb1_TUKI"
        SqlS = SqlS & ",tb1.TCD as tb1_TCD"
        SqlS = SqlS & ",tb1.HCD as tb1_HCD"
        SqlS = SqlS & ",tb1.DIV as tb1_DIV"
        SqlS = SqlS & ",tb1.CHKKEY as tb1_CHKKEY"
        SqlS = SqlS & ",tb1.J200101 as tb1_J200101"
        SqlS = SqlS & ",tb1.J200102 as tb1_J200102"
        SqlS = SqlS & ",tb1.J200103 as tb1_J200103"
        SqlS = SqlS & ",tb1.J200104 as tb1_J200104"
        SqlS = SqlS & ",tb1.J200105 as tb1_J200105"
        SqlS = SqlS & ",tb1.J200106 as tb1_J200106"
        SqlS = SqlS & ",tb1.J200107 as tb1_J200107"
        SqlS = SqlS & ",tb1.J200108 as tb1_J200108"
        SqlS = SqlS & ",tb1.J200109 as tb1_J200109"
        SqlS = SqlS & ",tb1.J200201 as tb1_J200201"
        SqlS = SqlS & ",tb1.J200202 as tb1_J200202"
        SqlS = SqlS & ",tb1.J200203 as tb1_J200203"
        SqlS = SqlS & ",tb1.J200204 as tb1_J200204"
        SqlS = SqlS & ",tb1.J200205 as tb1_J200205"
        SqlS = SqlS & ",tb1.J200206 as tb1_J200206"
        SqlS = SqlS & ",tb1.J200207 as tb1_J200207"
        SqlS = SqlS & ",tb1.J200208 as tb1_J200208"
        SqlS = SqlS & ",tb1.J200209 as tb1_J200209"
        SqlS = SqlS & ",tb1.J200301 as tb1_J200301"
        SqlS = SqlS & ",tb1.J200302 as tb1_J200302"
        SqlS = SqlS & ",tb1.J200303 as tb1_J200303"
        SqlS = SqlS & ",tb1.J200304 as tb1_J200304"
        SqlS = SqlS & ",tb1.J200305 as tb1_J200305"
        SqlS = SqlS & ",tb1.J200306 as tb1_J200306"
        SqlS = SqlS & ",tb1.J200307 as tb1_J200307"
        SqlS = SqlS & ",tb1.J200308 as tb1_J200308"
        SqlS = SqlS & ",tb1.J200309 as tb1_J200309"
        SqlS = SqlS & ",tb1.J200401 as tb1_J200401"
        SqlS = SqlS & ",tb1.J200402 as tb1_J200402"
        SqlS = SqlS & ",tb1.J200403 as tb1_J200403"
        SqlS = SqlS & ",tb1.J200404 as tb1_J200404"
        SqlS = SqlS & ",tb1.J200405 as tb1_J200405"
        SqlS = SqlS & ",tb1.J200406 as tb1_J200406"
        SqlS = SqlS & ",tb1.J200407 as tb1_J200407"
        SqlS = SqlS & ",tb1.J200408 as tb1_J200408"
        SqlS = SqlS & ",tb1.J200409 as tb1_J200409"
        SqlS = SqlS & ",tb1.J204001 as tb1_J204001"
        SqlS = SqlS & ",tb1.J204002 as tb1_J204002"
        SqlS = SqlS & ",tb1.J204003 as tb1_J204003"
        SqlS = SqlS & ",tb1.J204004 as tb1_J204004"
        SqlS = SqlS & ",tb1.J204005 as tb1_J204005"
        SqlS = SqlS & ",tb1.J204006 as tb1_J204006"
        SqlS = SqlS & ",tb1.J204007 as tb1_J204007"
        SqlS = SqlS & ",tb1.J204008 as tb1_J204008"
        SqlS = SqlS & ",tb1.J204009 as tb1_J204009"
        SqlS = SqlS & ",tb1.J204101 as tb1_J204101"
        SqlS = SqlS & ",tb1.J204102 as tb1_J204102"
        SqlS = SqlS & ",tb1.J204103 as tb1_J204103"
        SqlS = SqlS & ",tb1.J204104 as tb1_J204104"
        SqlS = SqlS & ",tb1.J204105 as tb1_J204105"
        SqlS = SqlS & ",tb1.J204106 as tb1_J204106"
        SqlS = SqlS & ",tb1.J204107 as tb1_J204107"
        SqlS = SqlS & ",tb1.J204108 as tb1_J204108"
        SqlS = SqlS & ",tb1.J204109 as tb1_J204109"
        SqlS = SqlS & ",tb1.J204401 as tb1_J204401"
        SqlS = SqlS & ",tb1.J204402 as tb1_J204402"
        SqlS = SqlS & ",tb1.J204403 as tb1_J204403"
        SqlS = SqlS & ",tb1.J204404 as tb1_J204404"
        SqlS = SqlS & ",tb1.J204405 as tb1_J204405"
        SqlS = SqlS & ",tb1.J204406 as tb1_J204406"
        SqlS = SqlS & ",tb1.J204407 as tb1_J204407"
        SqlS = SqlS & ",tb1.J204408 as tb1_J204408"
        SqlS = SqlS & ",tb1.J204409 as tb1_J204409"
        SqlS = SqlS & ",tb1.J204501 as tb1_J204501"
        SqlS = SqlS & ",tb1.J204502 as tb1_J204502"
        SqlS = SqlS & ",tb1.J204503 as tb1_J204503"
        SqlS = SqlS & ",tb1.J204504 as tb1_J204504"
        SqlS = SqlS & ",tb1.J204505 as tb1_J204505"
        SqlS = SqlS & ",tb1.J204506 as tb1_J204506"
        SqlS = SqlS & ",tb1.J204507 as tb1_J204507"
        SqlS = SqlS & ",tb1.J204508 as tb1_J204508"
        SqlS = SqlS & ",tb1.J204509 as tb1_J204509"
        SqlS = SqlS & ",tb1.J2201 as tb1_J2201"
        SqlS = SqlS & ",tb1.J2205 as tb1_J2205"
        SqlS = SqlS & " from JISY07011 as tb1"
        ' Same selection as J06011Z更22, narrowed to HCD 300 through 887, so rows outside that
        ' range keep their old J2201 and J2205.
        SqlS = SqlS & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                     " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                     " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and  " & " " & gikbn1.ToString & " = 0) or" & _
                     " ( (select SEL from 保険者マスタ where " & " " & _
                     " TCD = tb1.TCD" & " " & _
                     " and  HCD = tb1.HCD) " & " = 1  and  " & " " & gikbn1.ToString & "= 1)) " & _
                     " and  tb1.HCD between 300 and 887 " & _
                     " and  tb1.DIV = 02 "

        Try
            dbRecha = _database.ExecuteSql2(SqlS)

            If dbRecha.HasRows = True Then
                While dbRecha.Read = True

                    Dim fd_NENDO As Date = dbRecha("tb1_NENDO")
                    ' Each J2041xx and J2045xx value is converted to Decimal here, so a NULL in
                    ' any of these eighteen columns throws before the row is updated and ends the
                    ' loop through the wrapper below.
                    Dim w_J201 As Decimal = dbRecha("tb1_J204101")
                    Dim w_J252 As Decimal = dbRecha("tb1_J204102")
                    Dim w_J303 As Decimal = dbRecha("tb1_J204103")
                    Dim w_J354 As Decimal = dbRecha("tb1_J204104")
                    Dim w_J405 As Decimal = dbRecha("tb1_J204105")
                    Dim w_J456 As Decimal = dbRecha("tb1_J204106")
                    Dim w_J507 As Decimal = dbRecha("tb1_J204107")
                    Dim w_J558 As Decimal = dbRecha("tb1_J204108")
                    Dim w_J609 As Decimal = dbRecha("tb1_J204109")

                    Dim w_J313 As Decimal = dbRecha("tb1_J204501")
                    Dim w_J314 As Decimal = dbRecha("tb1_J204502")
                    Dim w_J315 As Decimal = dbRecha("tb1_J204503")
                    Dim w_J316 As Decimal = dbRecha("tb1_J204504")
                    Dim w_J317 As Decimal = dbRecha("tb1_J204505")
                    Dim w_J318 As Decimal = dbRecha("tb1_J204506")
                    Dim w_J319 As Decimal = dbRecha("tb1_J204507")
                    Dim w_J320 As Decimal = dbRecha("tb1_J204508")
                    Dim w_J321 As Decimal = dbRecha("tb1_J204509")


                    SqlS = "UPDATE JISY07011 SET "
                    ' The key columns are written back with the values just read, as in
                    ' J06011Z更22, so only J2201 and J2205 change.
                    SqlS = SqlS & " NENDO =  '" & dbRecha("tb1_NENDO") & "'"
                    SqlS = SqlS & ",TCD =  " & dbRecha("tb1_TCD")
                    SqlS = SqlS & ",HCD =  " & dbRecha("tb1_HCD")
                    SqlS = SqlS & ",DIV =  " & dbRecha("tb1_DIV")
                    SqlS = SqlS & ",CHKKEY =  '" & SqlText(dbRecha("tb1_CHKKEY")) & "'"

                    ' J2201 is the sum of the nine J2041xx amounts. For example, slots 01 and 04
                    ' holding 1200 and 800, with the other seven at 0, give J2201 = 2000.
                    SqlS = SqlS & ",J2201 =  " & CStr(w_J201 + w_J252 + w_J303 + w_J354 + w_J405 + w_J456 + w_J507 + w_J558 + w_J609)
                    ' J2205 likewise sums the nine J2045xx products, which J06011Z更23 has already
                    ' rounded down to whole units, so no rounding happens here.
                    SqlS = SqlS & ",J2205 =  " & CStr(w_J313 + w_J314 + w_J315 + w_J316 + w_J317 + w_J318 + w_J319 + w_J320 + w_J321)

                    SqlS = SqlS & " where PKSEQ = " & dbRecha("tb1_PKSEQ") & ";"

                    ' One UPDATE per row while the reader is still open; rows updated before a
                    ' later failure are not undone here.
                    _database.ExecuteSql(SqlS)


                End While
            End If
            J06011Z更51 = True
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so the method never returns False.
            Throw New Exception("J06011Z更51 " & ex.Message, ex)
        Finally
            If dbRecha IsNot Nothing Then dbRecha.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Marks each selected DIV 2 row by how many work rows share its NENDO, TCD and HCD: SEL
    ''' becomes 1 when fewer than 10 exist and 0 otherwise. The work rows come from J06011更31, so
    ''' this runs after it, and J06011Z更25 then deletes the rows marked 1.
    ''' </summary>
    Public Function J06011Z更24(gikbn1 As Integer) As Boolean
        Dim dbRecha As OdbcDataReader = Nothing
        J06011Z更24 = False
        Dim SqlS As String = ""
        SqlS = "select "
        SqlS = SqlS & " tb1.PKSEQ as tb1_PKSEQ"
        SqlS = SqlS & ",tb1.NENDO as tb1_NENDO"
        SqlS = SqlS & ",tb1.TCD as tb1_TCD"
        SqlS = SqlS & ",tb1.HCD as tb1_HCD"
        SqlS = SqlS & ",tb1.SEL as tb1_SEL"
        SqlS = SqlS & " from JISY07011 as tb1"
        SqlS = SqlS & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                     " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                     " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and  " & " " & gikbn1.ToString & " = 0) or" & _
                     " ( (select SEL from 保険者マスタ where " & " " & _
                     " TCD = tb1.TCD" & " " & _
                     " and  HCD = tb1.HCD) " & " = 1  and  " & " " & gikbn1.ToString & "= 1)) " & _
                     " and  tb1.HCD between 300 and 887 " & _
                     " and  tb1.DIV = 02 "

        Try
            dbRecha = _database.ExecuteSql2(SqlS)

            If dbRecha.HasRows = True Then
                While dbRecha.Read = True

                    Dim w_SuCount As Decimal

                    ' The count covers every work row of the insurer, whatever its DIV. J06011更31
                    ' inserts DIV 1 through 18, so an insurer with work rows for DIV 1–9 and one
                    ' for DIV 10 has a count of 10.
                    w_SuCount = Refer2("JISY07WK", "count(NENDO) as cnt", ("NENDO" & " = '" & dbRecha("tb1_NENDO") & "'") & " And " & _
                                                                              ("TCD") & " = " & dbRecha("tb1_TCD") & " And " & _
                                                                              ("HCD") & " = " & dbRecha("tb1_HCD"), "")



                    SqlS = "UPDATE JISY07011 SET "
                    ' A count of 9 gives SEL 1 and a count of 10 gives SEL 0. Only SEL is written;
                    ' no other column is touched.
                    SqlS = SqlS & " SEL =  " & CStr(If(w_SuCount < 10, 1, 0))

                    SqlS = SqlS & " where PKSEQ = " & dbRecha("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SqlS)


                End While
            End If
            J06011Z更24 = True
        Catch ex As Exception
            Throw New Exception("J06011Z更24 " & ex.Message, ex)
        Finally
            If dbRecha IsNot Nothing Then dbRecha.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deletes every JISY07011 row for FiscalYear and PrefectureNumber whose SEL is 1. gikbn1 and
    ''' InsurerNumber play no part, so rows of any insurer, any HCD and any DIV go, not only the DIV
    ''' 2 rows that J06011Z更24 marked.
    ''' </summary>
    Public Function J06011Z更25(gikbn1 As Integer) As Boolean
        J06011Z更25 = False
        Dim SqlS As String = ""
        SqlS = "  Delete From JISY07011 as tb1 "
        SqlS = SqlS & "  where tb1.NENDO ='" & FiscalYear & "'" & _
                          " and tb1.TCD = " & PrefectureNumber & _
                          " and tb1.SEL = 1"

        Try
            ' A single statement with no prior read and no row-count check, so zero matching rows
            ' still returns True.
            _database.ExecuteSql(SqlS)
            J06011Z更25 = True
        Catch ex As Exception
            Throw New Exception("J06011Z更25 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the JISY07WK work table from JISY08F31: it empties the table, then inserts one work
    ''' row per qualifying source row of DIV 1 through 18, folding in the amounts of the partner row
    ''' 18 DIV numbers higher. J06011Z更23 and J06011Z更24 read these work rows, so this runs before
    ''' them.
    ''' </summary>
    Public Function J06011更31(gikbn1 As Integer) As Boolean
        Dim dbRecha As OdbcDataReader = Nothing
        J06011更31 = False
        Dim SqlS As String = ""

        ' The whole work table is cleared for every year, prefecture and insurer, not just the
        ' rows this run rebuilds. This call sits outside the Try, so a failure here surfaces
        ' without the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        SqlS = "select "
        SqlS = SqlS & " tb1.NENDO as tb1_NENDO"
        SqlS = SqlS & ",tb1.TUKI as tb1_TUKI"
        SqlS = SqlS & ",tb1.TCD as tb1_TCD"
        SqlS = SqlS & ",tb1.HCD as tb1_HCD"
        SqlS = SqlS & ",tb1.DIV as tb1_DIV"
        SqlS = SqlS & ",tb1.CHKKEY as tb1_CHKKEY"
        SqlS = SqlS & ",tb1.J0001 as tb1_J0001"
        SqlS = SqlS & ",tb1.J0002 as tb1_J0002"
        SqlS = SqlS & ",tb1.J0003 as tb1_J0003"
        SqlS = SqlS & ",tb1.J0004 as tb1_J0004"
        SqlS = SqlS & ",tb1.J0010 as tb1_J0010"
        SqlS = SqlS & ",tb1.J0011 as tb1_J0011"
        SqlS = SqlS & ",tb1.J0014 as tb1_J0014"
        SqlS = SqlS & ",tb1.J0017 as tb1_J0017"
        SqlS = SqlS & " from JISY08F31 as tb1"
        ' A source row qualifies only with a non-empty J0010 and either its own J0011 nonzero or
        ' its partner row's J0011 nonzero. The partner subquery must return at most one row; a
        ' missing partner yields NULL, the comparison is then not true, and only the row's own
        ' J0011 decides.
        SqlS = SqlS & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                     " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                     " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and  " & " " & gikbn1.ToString & " = 0) or" & _
                     " ( (select SEL from 保険者マスタ where " & " " & _
                     " TCD = tb1.TCD" & " " & _
                     " and  HCD = tb1.HCD) " & " = 1  and  " & " " & gikbn1.ToString & "= 1)) " & _
                     " and  tb1.J0010<>'' " & _
                     " and  tb1.HCD between 300 and 887 " & _
                     " and  tb1.DIV between 01 and 18 " & _
                     " and  (tb1.J0011<>0 " & _
                     " or  ( (select J0011 from JISY08F31 where " & " " & _
                     " NENDO = tb1.NENDO" & " " & _
                     " and  TCD = tb1.TCD" & " " & _
                     " and  HCD = tb1.HCD" & " " & _
                     " and  DIV = tb1.DIV+18" & ") <>0)) "

        Try
            dbRecha = _database.ExecuteSql2(SqlS)

            If dbRecha.HasRows = True Then
                While dbRecha.Read = True
                    SqlS = "insert into JISY07WK("
                    SqlS = SqlS & "  NENDO"
                    SqlS = SqlS & " ,TUKI"
                    SqlS = SqlS & " ,TCD"
                    SqlS = SqlS & " ,HCD"
                    SqlS = SqlS & " ,DIV"
                    SqlS = SqlS & " ,CHKKEY"
                    SqlS = SqlS & " ,J0001"
                    SqlS = SqlS & " ,J0002"
                    SqlS = SqlS & " ,J0003"
                    SqlS = SqlS & " ,J0004"
                    SqlS = SqlS & " ,J0040"
                    SqlS = SqlS & " ,J0041"
                    SqlS = SqlS & " ,J0042"
                    SqlS = SqlS & " ,J0044"
                    SqlS = SqlS & " ,J0045"
                    SqlS = SqlS & ")"
                    SqlS = SqlS & " values("
                    SqlS = SqlS & " '" & dbRecha("tb1_NENDO") & "'"
                    ' A NULL TUKI stays NULL in the work row instead of becoming a quoted value.
                    SqlS = SqlS & "," & IIf(IsDBNull(dbRecha("tb1_TUKI")) = True, "null", "'" & dbRecha("tb1_TUKI") & "'")
                    SqlS = SqlS & "," & dbRecha("tb1_TCD").ToString
                    SqlS = SqlS & "," & dbRecha("tb1_HCD").ToString
                    ' J06011Z更23 later subtracts 9 from this DIV to pick a slot, so DIV 10 through
                    ' 18 land in slots 01 through 09; the DIV 1–9 rows are counted by J06011Z更24
                    ' but fill no slot.
                    SqlS = SqlS & ",'" & dbRecha("tb1_DIV") & "'"
                    SqlS = SqlS & ",'" & SqlText(dbRecha("tb1_CHKKEY")) & "'"
                    SqlS = SqlS & ",'" & SqlText(dbRecha("tb1_J0001")) & "'"
                    SqlS = SqlS & ",'" & SqlText(dbRecha("tb1_J0002")) & "'"
                    SqlS = SqlS & ",'" & SqlText(dbRecha("tb1_J0003")) & "'"
                    SqlS = SqlS & ",'" & SqlText(dbRecha("tb1_J0004")) & "'"
                    ' J0010 is stored as J0040, the text that J06011Z更23 copies into J2040xx.
                    SqlS = SqlS & ",'" & SqlText(dbRecha("tb1_J0010")) & "'"
                    ' J0041 is this row's J0011 minus J0014 plus the same difference from the
                    ' partner row at DIV + 18, fetched through Refer2. For example, DIV 5 with
                    ' 1000 and 200 and a DIV 23 partner with 300 and 100 gives 800 + 200 = 1000.
                    SqlS = SqlS & "," & ((dbRecha("tb1_J0011") - dbRecha("tb1_J0014")) + Refer2("JISY08F31", "J0011-J0014", ("NENDO" & " = '" & dbRecha("tb1_NENDO") & "'") & " And " & _
                                                                              ("TCD") & " = " & dbRecha("tb1_TCD") & " And " & _
                                                                              ("HCD") & " = " & dbRecha("tb1_HCD") & " And " & _
                                                                              ("DIV") & " = " & dbRecha("tb1_DIV") + 18, "") + 0)
                    ' J0042 and J0045 are always inserted as 0.
                    SqlS = SqlS & ",0"
                    ' J0017 becomes J0044, which J06011Z更23 rounds to four places as the unit
                    ' price. The + 0 binds before the &, so the value is added numerically and the
                    ' result is then quoted as text.
                    SqlS = SqlS & ",'" & dbRecha("tb1_J0017") + 0 & "'"
                    SqlS = SqlS & ",0"

                    SqlS = SqlS & ");"

                    _database.ExecuteSql(SqlS)
                End While
            End If
            ' True is set only after every insert; any failure inside the Try is rethrown with the
            ' method name, and inserts already made stay in the work table.
            J06011更31 = True
        Catch ex As Exception
            Throw New Exception("J06011更31 " & ex.Message, ex)
        Finally
            If dbRecha IsNot Nothing Then dbRecha.Dispose()
        End Try

    End Function

End Class
