' Recomputes summary columns on the DIV 04 rows of JISY07001 for the current fiscal year and
' prefecture. One SELECT pairs each DIV 04 row with its DIV 00 row for the same NENDO, TCD and
' HCD, and a separate UPDATE keyed on PKSEQ is issued for every row returned. Each UPDATE copies
' J0012 and J0019 from the DIV 00 row. It also sets J2201, J2202, J2207, J2208 and J2205 to the
' sums of fifteen detail columns each. FiscalYear, PrefectureNumber, InsurerNumber and _database
' come from elsewhere in the partial class ClsKousinJ and are read when the SQL is built. Option
' Strict Off lets the Object values from the reader be assigned straight to Decimal and String
' variables and concatenated into SQL text.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 selects the row set: 0 limits the update to the single insurer InsurerNumber, 1 takes
    ''' every insurer whose 保険者マスタ row has SEL = 1 for the same TCD, and any other value makes both
    ''' branches false, so nothing matches. Returns True once the loop finishes, including when no
    ''' row matched; a failure reaches the caller as the wrapped exception thrown in the Catch
    ''' rather than as False.
    ''' </summary>
    Public Function J06001Z更51(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the query produced a reader; if
        ' ExecuteSql2 throws, dr stays Nothing and Dispose is skipped.
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after the loop completes; because the Catch always rethrows, the
        ' initial False is never what the caller receives.
        Dim bRet As Boolean = False
        Dim strSql As String

        ' Holds the UPDATE text and is rebuilt from scratch for every row read, so nothing carries
        ' over between rows.
        Dim strSQ As String

        ' Every column gets a tb1_ or tb2_ alias because both sides of the self join share the
        ' same column names; the dr.Item calls below look values up by these aliases, so renaming
        ' one here requires the matching change in those calls.
        strSql = "select "
        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
        strSql = strSql & ",tb1.J0012 as tb1_J0012"
        strSql = strSql & ",tb1.J0019 as tb1_J0019"
        strSql = strSql & ",tb1.J200101 as tb1_J200101"
        strSql = strSql & ",tb1.J200102 as tb1_J200102"
        strSql = strSql & ",tb1.J200103 as tb1_J200103"
        strSql = strSql & ",tb1.J200104 as tb1_J200104"
        strSql = strSql & ",tb1.J200105 as tb1_J200105"
        strSql = strSql & ",tb1.J200106 as tb1_J200106"
        strSql = strSql & ",tb1.J200107 as tb1_J200107"
        strSql = strSql & ",tb1.J200108 as tb1_J200108"
        strSql = strSql & ",tb1.J200109 as tb1_J200109"
        strSql = strSql & ",tb1.J200110 as tb1_J200110"
        strSql = strSql & ",tb1.J200111 as tb1_J200111"
        strSql = strSql & ",tb1.J200112 as tb1_J200112"
        strSql = strSql & ",tb1.J200113 as tb1_J200113"
        strSql = strSql & ",tb1.J200114 as tb1_J200114"
        strSql = strSql & ",tb1.J200115 as tb1_J200115"
        strSql = strSql & ",tb1.J200201 as tb1_J200201"
        strSql = strSql & ",tb1.J200202 as tb1_J200202"
        strSql = strSql & ",tb1.J200203 as tb1_J200203"
        strSql = strSql & ",tb1.J200204 as tb1_J200204"
        strSql = strSql & ",tb1.J200205 as tb1_J200205"
        strSql = strSql & ",tb1.J200206 as tb1_J200206"
        strSql = strSql & ",tb1.J200207 as tb1_J200207"
        strSql = strSql & ",tb1.J200208 as tb1_J200208"
        strSql = strSql & ",tb1.J200209 as tb1_J200209"
        strSql = strSql & ",tb1.J200210 as tb1_J200210"
        strSql = strSql & ",tb1.J200211 as tb1_J200211"
        strSql = strSql & ",tb1.J200212 as tb1_J200212"
        strSql = strSql & ",tb1.J200213 as tb1_J200213"
        strSql = strSql & ",tb1.J200214 as tb1_J200214"
        strSql = strSql & ",tb1.J200215 as tb1_J200215"
        strSql = strSql & ",tb1.J200301 as tb1_J200301"
        strSql = strSql & ",tb1.J200302 as tb1_J200302"
        strSql = strSql & ",tb1.J200303 as tb1_J200303"
        strSql = strSql & ",tb1.J200304 as tb1_J200304"
        strSql = strSql & ",tb1.J200305 as tb1_J200305"
        strSql = strSql & ",tb1.J200306 as tb1_J200306"
        strSql = strSql & ",tb1.J200307 as tb1_J200307"
        strSql = strSql & ",tb1.J200308 as tb1_J200308"
        strSql = strSql & ",tb1.J200309 as tb1_J200309"
        strSql = strSql & ",tb1.J200310 as tb1_J200310"
        strSql = strSql & ",tb1.J200311 as tb1_J200311"
        strSql = strSql & ",tb1.J200312 as tb1_J200312"
        strSql = strSql & ",tb1.J200313 as tb1_J200313"
        strSql = strSql & ",tb1.J200314 as tb1_J200314"
        strSql = strSql & ",tb1.J200315 as tb1_J200315"
        strSql = strSql & ",tb1.J200401 as tb1_J200401"
        strSql = strSql & ",tb1.J200402 as tb1_J200402"
        strSql = strSql & ",tb1.J200403 as tb1_J200403"
        strSql = strSql & ",tb1.J200404 as tb1_J200404"
        strSql = strSql & ",tb1.J200405 as tb1_J200405"
        strSql = strSql & ",tb1.J200406 as tb1_J200406"
        strSql = strSql & ",tb1.J200407 as tb1_J200407"
        strSql = strSql & ",tb1.J200408 as tb1_J200408"
        strSql = strSql & ",tb1.J200409 as tb1_J200409"
        strSql = strSql & ",tb1.J200410 as tb1_J200410"
        strSql = strSql & ",tb1.J200411 as tb1_J200411"
        strSql = strSql & ",tb1.J200412 as tb1_J200412"
        strSql = strSql & ",tb1.J200413 as tb1_J200413"
        strSql = strSql & ",tb1.J200414 as tb1_J200414"
        strSql = strSql & ",tb1.J200415 as tb1_J200415"

        strSql = strSql & ",tb1.J204001 as tb1_J204001"
        strSql = strSql & ",tb1.J204002 as tb1_J204002"
        strSql = strSql & ",tb1.J204003 as tb1_J204003"
        strSql = strSql & ",tb1.J204004 as tb1_J204004"
        strSql = strSql & ",tb1.J204005 as tb1_J204005"
        strSql = strSql & ",tb1.J204006 as tb1_J204006"
        strSql = strSql & ",tb1.J204007 as tb1_J204007"
        strSql = strSql & ",tb1.J204008 as tb1_J204008"
        strSql = strSql & ",tb1.J204009 as tb1_J204009"
        strSql = strSql & ",tb1.J204010 as tb1_J204010"
        strSql = strSql & ",tb1.J204011 as tb1_J204011"
        strSql = strSql & ",tb1.J204012 as tb1_J204012"
        strSql = strSql & ",tb1.J204013 as tb1_J204013"
        strSql = strSql & ",tb1.J204014 as tb1_J204014"
        strSql = strSql & ",tb1.J204015 as tb1_J204015"
        ' J204101 through J204115 are the fifteen values added up into J2201.
        strSql = strSql & ",tb1.J204101 as tb1_J204101"
        strSql = strSql & ",tb1.J204102 as tb1_J204102"
        strSql = strSql & ",tb1.J204103 as tb1_J204103"
        strSql = strSql & ",tb1.J204104 as tb1_J204104"
        strSql = strSql & ",tb1.J204105 as tb1_J204105"
        strSql = strSql & ",tb1.J204106 as tb1_J204106"
        strSql = strSql & ",tb1.J204107 as tb1_J204107"
        strSql = strSql & ",tb1.J204108 as tb1_J204108"
        strSql = strSql & ",tb1.J204109 as tb1_J204109"
        strSql = strSql & ",tb1.J204110 as tb1_J204110"
        strSql = strSql & ",tb1.J204111 as tb1_J204111"
        strSql = strSql & ",tb1.J204112 as tb1_J204112"
        strSql = strSql & ",tb1.J204113 as tb1_J204113"
        strSql = strSql & ",tb1.J204114 as tb1_J204114"
        strSql = strSql & ",tb1.J204115 as tb1_J204115"

        ' J204201 through J204215 are summed into J2202.
        strSql = strSql & ",tb1.J204201 as tb1_J204201"
        strSql = strSql & ",tb1.J204202 as tb1_J204202"
        strSql = strSql & ",tb1.J204203 as tb1_J204203"
        strSql = strSql & ",tb1.J204204 as tb1_J204204"
        strSql = strSql & ",tb1.J204205 as tb1_J204205"
        strSql = strSql & ",tb1.J204206 as tb1_J204206"
        strSql = strSql & ",tb1.J204207 as tb1_J204207"
        strSql = strSql & ",tb1.J204208 as tb1_J204208"
        strSql = strSql & ",tb1.J204209 as tb1_J204209"
        strSql = strSql & ",tb1.J204210 as tb1_J204210"
        strSql = strSql & ",tb1.J204211 as tb1_J204211"
        strSql = strSql & ",tb1.J204212 as tb1_J204212"
        strSql = strSql & ",tb1.J204213 as tb1_J204213"
        strSql = strSql & ",tb1.J204214 as tb1_J204214"
        strSql = strSql & ",tb1.J204215 as tb1_J204215"

        ' J204701 through J204715 are summed into J2207.
        strSql = strSql & ",tb1.J204701 as tb1_J204701"
        strSql = strSql & ",tb1.J204702 as tb1_J204702"
        strSql = strSql & ",tb1.J204703 as tb1_J204703"
        strSql = strSql & ",tb1.J204704 as tb1_J204704"
        strSql = strSql & ",tb1.J204705 as tb1_J204705"
        strSql = strSql & ",tb1.J204706 as tb1_J204706"
        strSql = strSql & ",tb1.J204707 as tb1_J204707"
        strSql = strSql & ",tb1.J204708 as tb1_J204708"
        strSql = strSql & ",tb1.J204709 as tb1_J204709"
        strSql = strSql & ",tb1.J204710 as tb1_J204710"
        strSql = strSql & ",tb1.J204711 as tb1_J204711"
        strSql = strSql & ",tb1.J204712 as tb1_J204712"
        strSql = strSql & ",tb1.J204713 as tb1_J204713"
        strSql = strSql & ",tb1.J204714 as tb1_J204714"
        strSql = strSql & ",tb1.J204715 as tb1_J204715"
        ' J204801 through J204815 are summed into J2208.
        strSql = strSql & ",tb1.J204801 as tb1_J204801"
        strSql = strSql & ",tb1.J204802 as tb1_J204802"
        strSql = strSql & ",tb1.J204803 as tb1_J204803"
        strSql = strSql & ",tb1.J204804 as tb1_J204804"
        strSql = strSql & ",tb1.J204805 as tb1_J204805"
        strSql = strSql & ",tb1.J204806 as tb1_J204806"
        strSql = strSql & ",tb1.J204807 as tb1_J204807"
        strSql = strSql & ",tb1.J204808 as tb1_J204808"
        strSql = strSql & ",tb1.J204809 as tb1_J204809"
        strSql = strSql & ",tb1.J204810 as tb1_J204810"
        strSql = strSql & ",tb1.J204811 as tb1_J204811"
        strSql = strSql & ",tb1.J204812 as tb1_J204812"
        strSql = strSql & ",tb1.J204813 as tb1_J204813"
        strSql = strSql & ",tb1.J204814 as tb1_J204814"
        strSql = strSql & ",tb1.J204815 as tb1_J204815"

        strSql = strSql & ",tb1.J204401 as tb1_J204401"
        strSql = strSql & ",tb1.J204402 as tb1_J204402"
        strSql = strSql & ",tb1.J204403 as tb1_J204403"
        strSql = strSql & ",tb1.J204404 as tb1_J204404"
        strSql = strSql & ",tb1.J204405 as tb1_J204405"
        strSql = strSql & ",tb1.J204406 as tb1_J204406"
        strSql = strSql & ",tb1.J204407 as tb1_J204407"
        strSql = strSql & ",tb1.J204408 as tb1_J204408"
        strSql = strSql & ",tb1.J204409 as tb1_J204409"
        strSql = strSql & ",tb1.J204410 as tb1_J204410"
        strSql = strSql & ",tb1.J204411 as tb1_J204411"
        strSql = strSql & ",tb1.J204412 as tb1_J204412"
        strSql = strSql & ",tb1.J204413 as tb1_J204413"
        strSql = strSql & ",tb1.J204414 as tb1_J204414"
        strSql = strSql & ",tb1.J204415 as tb1_J204415"
        ' J204501 through J204515 are summed into J2205.
        strSql = strSql & ",tb1.J204501 as tb1_J204501"
        strSql = strSql & ",tb1.J204502 as tb1_J204502"
        strSql = strSql & ",tb1.J204503 as tb1_J204503"
        strSql = strSql & ",tb1.J204504 as tb1_J204504"
        strSql = strSql & ",tb1.J204505 as tb1_J204505"
        strSql = strSql & ",tb1.J204506 as tb1_J204506"
        strSql = strSql & ",tb1.J204507 as tb1_J204507"
        strSql = strSql & ",tb1.J204508 as tb1_J204508"
        strSql = strSql & ",tb1.J204509 as tb1_J204509"
        strSql = strSql & ",tb1.J204510 as tb1_J204510"
        strSql = strSql & ",tb1.J204511 as tb1_J204511"
        strSql = strSql & ",tb1.J204512 as tb1_J204512"
        strSql = strSql & ",tb1.J204513 as tb1_J204513"
        strSql = strSql & ",tb1.J204514 as tb1_J204514"
        strSql = strSql & ",tb1.J204515 as tb1_J204515"

        strSql = strSql & ",tb1.J2201 as tb1_J2201"
        strSql = strSql & ",tb1.J2202 as tb1_J2202"
        strSql = strSql & ",tb1.J2207 as tb1_J2207"
        strSql = strSql & ",tb1.J2208 as tb1_J2208"
        strSql = strSql & ",tb1.J2205 as tb1_J2205"

        ' These two values come from the paired DIV 00 row and are copied verbatim, or as Null,
        ' into the DIV 04 row being updated.
        strSql = strSql & ",tb2.J0012 as tb2_J0012"
        strSql = strSql & ",tb2.J0019 as tb2_J0019"

        ' Both sides of the join are the same table; tb1 is the row that gets updated and tb2 is
        ' the row its J0012 and J0019 are copied from.
        strSql = strSql & " from JISY07001 as tb1"

        ' The join key is NENDO, TCD and HCD only. If more than one DIV 00 row shares a key, a tb1
        ' row comes back once per partner and is updated that many times, with the last pair's
        ' J0012 and J0019 left in place.
        strSql = strSql & " left join JISY07001 as tb2 on " &
                          "tb1.NENDO = " & " tb2.NENDO and " &
                          "tb1.TCD = " & " tb2.TCD and " &
                          "tb1.HCD = " & " tb2.HCD"

        ' FiscalYear is embedded as a quoted literal, while PrefectureNumber, InsurerNumber and
        ' gikbn1 are embedded unquoted through ToString. With gikbn1 = 0 and InsurerNumber = 12,
        ' the text reads "(tb1.HCD = 12 and 0 = 0) or (... = 1 and 0= 1)", so only HCD 12
        ' qualifies. With gikbn1 = 1 the first branch is false and the 保険者マスタ SEL test decides.
        ' Because tb2.DIV is tested in the WHERE clause, a tb1 row with no DIV 00 partner has a
        ' null tb2.DIV and drops out.
        strSql = strSql & "  where " &
                          "tb1.NENDO = " & " '" & (FiscalYear) & "' " & " and " &
                          " tb1.TCD = " & " " & (PrefectureNumber).ToString & " " & " and " &
                          " ((tb1.HCD = " & " " & (InsurerNumber).ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)" &
                          " or " &
                          "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1 " & " and " &
                          "  " & gikbn1.ToString & "= 1" & "))" & "  and " &
                          " tb1.HCD" & " between 001 and 299 " & " and " &
                          " tb1.DIV = 04" & "  and " &
                          " tb2.DIV = 00"

        Try

            ' The result of ExecuteSql2 is cast to an ODBC reader. That reader stays open for the
            ' whole loop and is released only in the Finally block.
            dr = CType(_database.ExecuteSql2(strSql), OdbcDataReader)

            ' When the SELECT returns nothing, the loop is skipped and the method still reports
            ' True.
            If dr.HasRows = True Then
                ' Each Read moves to one row, and that row's UPDATE is built and executed before
                ' the next Read. The updates therefore run while the reader over the same table is
                ' still open.
                While dr.Read = True

                    Dim WNENDO As Date

                    Dim wJ200101 As String
                    Dim wJ200102 As String
                    Dim wJ200103 As String
                    Dim wJ200104 As String
                    Dim wJ200105 As String
                    Dim wJ200106 As String
                    Dim wJ200107 As String
                    Dim wJ200108 As String
                    Dim wJ200109 As String
                    Dim wJ200110 As String
                    Dim wJ200111 As String
                    Dim wJ200112 As String
                    Dim wJ200113 As String
                    Dim wJ200114 As String
                    Dim wJ200115 As String

                    WNENDO = dr.Item("tb1_NENDO")

                    wJ200101 = dr.Item("tb1_J200101")
                    wJ200102 = dr.Item("tb1_J200102")
                    wJ200103 = dr.Item("tb1_J200103")
                    wJ200104 = dr.Item("tb1_J200104")
                    wJ200105 = dr.Item("tb1_J200105")
                    wJ200106 = dr.Item("tb1_J200106")
                    wJ200107 = dr.Item("tb1_J200107")
                    wJ200108 = dr.Item("tb1_J200108")
                    wJ200109 = dr.Item("tb1_J200109")
                    wJ200110 = dr.Item("tb1_J200110")
                    wJ200111 = dr.Item("tb1_J200111")
                    wJ200112 = dr.Item("tb1_J200112")
                    wJ200113 = dr.Item("tb1_J200113")
                    wJ200114 = dr.Item("tb1_J200114")
                    wJ200115 = dr.Item("tb1_J200115")

                    ' The detail values are held as Decimal so the totals add exactly, without
                    ' binary floating-point rounding. For example, J204101 = 1.5 and J204102 =
                    ' 2.25 with the other thirteen at 0 gives J2201 = 3.75.
                    Dim wJ204101 As Decimal
                    Dim wJ204102 As Decimal
                    Dim wJ204103 As Decimal
                    Dim wJ204104 As Decimal
                    Dim wJ204105 As Decimal
                    Dim wJ204106 As Decimal
                    Dim wJ204107 As Decimal
                    Dim wJ204108 As Decimal
                    Dim wJ204109 As Decimal
                    Dim wJ204110 As Decimal
                    Dim wJ204111 As Decimal
                    Dim wJ204112 As Decimal
                    Dim wJ204113 As Decimal
                    Dim wJ204114 As Decimal
                    Dim wJ204115 As Decimal

                    Dim wJ204201 As Decimal
                    Dim wJ204202 As Decimal
                    Dim wJ204203 As Decimal
                    Dim wJ204204 As Decimal
                    Dim wJ204205 As Decimal
                    Dim wJ204206 As Decimal
                    Dim wJ204207 As Decimal
                    Dim wJ204208 As Decimal
                    Dim wJ204209 As Decimal
                    Dim wJ204210 As Decimal
                    Dim wJ204211 As Decimal
                    Dim wJ204212 As Decimal
                    Dim wJ204213 As Decimal
                    Dim wJ204214 As Decimal
                    Dim wJ204215 As Decimal

                    Dim wJ204701 As Decimal
                    Dim wJ204702 As Decimal
                    Dim wJ204703 As Decimal
                    Dim wJ204704 As Decimal
                    Dim wJ204705 As Decimal
                    Dim wJ204706 As Decimal
                    Dim wJ204707 As Decimal
                    Dim wJ204708 As Decimal
                    Dim wJ204709 As Decimal
                    Dim wJ204710 As Decimal
                    Dim wJ204711 As Decimal
                    Dim wJ204712 As Decimal
                    Dim wJ204713 As Decimal
                    Dim wJ204714 As Decimal
                    Dim wJ204715 As Decimal

                    Dim wJ204801 As Decimal
                    Dim wJ204802 As Decimal
                    Dim wJ204803 As Decimal
                    Dim wJ204804 As Decimal
                    Dim wJ204805 As Decimal
                    Dim wJ204806 As Decimal
                    Dim wJ204807 As Decimal
                    Dim wJ204808 As Decimal
                    Dim wJ204809 As Decimal
                    Dim wJ204810 As Decimal
                    Dim wJ204811 As Decimal
                    Dim wJ204812 As Decimal
                    Dim wJ204813 As Decimal
                    Dim wJ204814 As Decimal
                    Dim wJ204815 As Decimal

                    Dim wJ204401 As Decimal
                    Dim wJ204402 As Decimal
                    Dim wJ204403 As Decimal
                    Dim wJ204404 As Decimal
                    Dim wJ204405 As Decimal
                    Dim wJ204406 As Decimal
                    Dim wJ204407 As Decimal
                    Dim wJ204408 As Decimal
                    Dim wJ204409 As Decimal
                    Dim wJ204410 As Decimal
                    Dim wJ204411 As Decimal
                    Dim wJ204412 As Decimal
                    Dim wJ204413 As Decimal
                    Dim wJ204414 As Decimal
                    Dim wJ204415 As Decimal

                    Dim wJ204501 As Decimal
                    Dim wJ204502 As Decimal
                    Dim wJ204503 As Decimal
                    Dim wJ204504 As Decimal
                    Dim wJ204505 As Decimal
                    Dim wJ204506 As Decimal
                    Dim wJ204507 As Decimal
                    Dim wJ204508 As Decimal
                    Dim wJ204509 As Decimal
                    Dim wJ204510 As Decimal
                    Dim wJ204511 As Decimal
                    Dim wJ204512 As Decimal
                    Dim wJ204513 As Decimal
                    Dim wJ204514 As Decimal
                    Dim wJ204515 As Decimal

                    ' With Option Strict Off, each Object from the reader is converted implicitly
                    ' to Decimal. A DBNull in any of these columns throws during conversion, which
                    ' the Catch wraps. Processing then stops at that row, after the UPDATEs for
                    ' earlier rows have already been executed.
                    wJ204101 = dr.Item("tb1_J204101")
                    wJ204102 = dr.Item("tb1_J204102")
                    wJ204103 = dr.Item("tb1_J204103")
                    wJ204104 = dr.Item("tb1_J204104")
                    wJ204105 = dr.Item("tb1_J204105")
                    wJ204106 = dr.Item("tb1_J204106")
                    wJ204107 = dr.Item("tb1_J204107")
                    wJ204108 = dr.Item("tb1_J204108")
                    wJ204109 = dr.Item("tb1_J204109")
                    wJ204110 = dr.Item("tb1_J204110")
                    wJ204111 = dr.Item("tb1_J204111")
                    wJ204112 = dr.Item("tb1_J204112")
                    wJ204113 = dr.Item("tb1_J204113")
                    wJ204114 = dr.Item("tb1_J204114")
                    wJ204115 = dr.Item("tb1_J204115")

                    wJ204201 = dr.Item("tb1_J204201")
                    wJ204202 = dr.Item("tb1_J204202")
                    wJ204203 = dr.Item("tb1_J204203")
                    wJ204204 = dr.Item("tb1_J204204")
                    wJ204205 = dr.Item("tb1_J204205")
                    wJ204206 = dr.Item("tb1_J204206")
                    wJ204207 = dr.Item("tb1_J204207")
                    wJ204208 = dr.Item("tb1_J204208")
                    wJ204209 = dr.Item("tb1_J204209")
                    wJ204210 = dr.Item("tb1_J204210")
                    wJ204211 = dr.Item("tb1_J204211")
                    wJ204212 = dr.Item("tb1_J204212")
                    wJ204213 = dr.Item("tb1_J204213")
                    wJ204214 = dr.Item("tb1_J204214")
                    wJ204215 = dr.Item("tb1_J204215")

                    wJ204701 = dr.Item("tb1_J204701")
                    wJ204702 = dr.Item("tb1_J204702")
                    wJ204703 = dr.Item("tb1_J204703")
                    wJ204704 = dr.Item("tb1_J204704")
                    wJ204705 = dr.Item("tb1_J204705")
                    wJ204706 = dr.Item("tb1_J204706")
                    wJ204707 = dr.Item("tb1_J204707")
                    wJ204708 = dr.Item("tb1_J204708")
                    wJ204709 = dr.Item("tb1_J204709")
                    wJ204710 = dr.Item("tb1_J204710")
                    wJ204711 = dr.Item("tb1_J204711")
                    wJ204712 = dr.Item("tb1_J204712")
                    wJ204713 = dr.Item("tb1_J204713")
                    wJ204714 = dr.Item("tb1_J204714")
                    wJ204715 = dr.Item("tb1_J204715")

                    wJ204801 = dr.Item("tb1_J204801")
                    wJ204802 = dr.Item("tb1_J204802")
                    wJ204803 = dr.Item("tb1_J204803")
                    wJ204804 = dr.Item("tb1_J204804")
                    wJ204805 = dr.Item("tb1_J204805")
                    wJ204806 = dr.Item("tb1_J204806")
                    wJ204807 = dr.Item("tb1_J204807")
                    wJ204808 = dr.Item("tb1_J204808")
                    wJ204809 = dr.Item("tb1_J204809")
                    wJ204810 = dr.Item("tb1_J204810")
                    wJ204811 = dr.Item("tb1_J204811")
                    wJ204812 = dr.Item("tb1_J204812")
                    wJ204813 = dr.Item("tb1_J204813")
                    wJ204814 = dr.Item("tb1_J204814")
                    wJ204815 = dr.Item("tb1_J204815")

                    wJ204401 = dr.Item("tb1_J204401")
                    wJ204402 = dr.Item("tb1_J204402")
                    wJ204403 = dr.Item("tb1_J204403")
                    wJ204404 = dr.Item("tb1_J204404")
                    wJ204405 = dr.Item("tb1_J204405")
                    wJ204406 = dr.Item("tb1_J204406")
                    wJ204407 = dr.Item("tb1_J204407")
                    wJ204408 = dr.Item("tb1_J204408")
                    wJ204409 = dr.Item("tb1_J204409")
                    wJ204410 = dr.Item("tb1_J204410")
                    wJ204411 = dr.Item("tb1_J204411")
                    wJ204412 = dr.Item("tb1_J204412")
                    wJ204413 = dr.Item("tb1_J204413")
                    wJ204414 = dr.Item("tb1_J204414")
                    wJ204415 = dr.Item("tb1_J204415")

                    wJ204501 = dr.Item("tb1_J204501")
                    wJ204502 = dr.Item("tb1_J204502")
                    wJ204503 = dr.Item("tb1_J204503")
                    wJ204504 = dr.Item("tb1_J204504")
                    wJ204505 = dr.Item("tb1_J204505")
                    wJ204506 = dr.Item("tb1_J204506")
                    wJ204507 = dr.Item("tb1_J204507")
                    wJ204508 = dr.Item("tb1_J204508")
                    wJ204509 = dr.Item("tb1_J204509")
                    wJ204510 = dr.Item("tb1_J204510")
                    wJ204511 = dr.Item("tb1_J204511")
                    wJ204512 = dr.Item("tb1_J204512")
                    wJ204513 = dr.Item("tb1_J204513")
                    wJ204514 = dr.Item("tb1_J204514")
                    wJ204515 = dr.Item("tb1_J204515")

                    ' The SET list always starts with J0012 and no comma, and every later column
                    ' adds its own leading comma. J0012 must therefore stay first, or the
                    ' generated SQL loses a separator.
                    strSQ = "UPDATE JISY07001 SET "

                    'J0012
                    '--update column set value
                    If IsDBNull(dr.Item("tb2_J0012")) = True Then
                        ' A missing DIV 00 value is written as SQL Null, so the DIV 04 row mirrors
                        ' the absence rather than keeping its previous J0012.
                        strSQ = strSQ & " J0012 = Null"
                    Else
                        ' Single quotes inside the value are doubled so the literal stays intact;
                        ' a stored value ab'c is written as 'ab''c'.
                        strSQ += " J0012 = " & "'" & Replace(CStr(dr.Item("tb2_J0012")), "'", "''") & "'"
                    End If

                    'J0019
                    '--update column set value
                    If IsDBNull(dr.Item("tb2_J0019")) = True Then
                        ' J0019 follows the same rule as J0012: Null when the DIV 00 row has none,
                        ' otherwise a quoted copy.
                        strSQ = strSQ & ",J0019 = Null"
                    Else
                        ' Quote doubling here matches J0012, so the same ab'c example yields
                        ' 'ab''c'. Each sum that follows is passed through CStr and appended
                        ' unquoted as a numeric literal.
                        strSQ += ",J0019 = " & "'" & Replace(CStr(dr.Item("tb2_J0019")), "'", "''") & "'"
                    End If

                    'For J06002(Add)(ST)

                    'J2201
                    strSQ = strSQ & ",J2201 = " & " " & CStr(wJ204101 + wJ204102 + wJ204103 + wJ204104 _
                                                             + wJ204105 + wJ204106 + wJ204107 + wJ204108 _
                                                             + wJ204109 + wJ204110 + wJ204111 + wJ204112 _
                                                             + wJ204113 + wJ204114 + wJ204115)

                    'J2202
                    strSQ = strSQ & ",J2202 = " & " " & CStr(wJ204201 + wJ204202 + wJ204203 + wJ204204 _
                                                             + wJ204205 + wJ204206 + wJ204207 + wJ204208 _
                                                             + wJ204209 + wJ204210 + wJ204211 + wJ204212 _
                                                             + wJ204213 + wJ204214 + wJ204215)

                    'J2207
                    strSQ = strSQ & ",J2207 = " & " " & CStr(wJ204701 + wJ204702 + wJ204703 + wJ204704 _
                                                             + wJ204705 + wJ204706 + wJ204707 + wJ204708 _
                                                             + wJ204709 + wJ204710 + wJ204711 + wJ204712 _
                                                             + wJ204713 + wJ204714 + wJ204715)

                    'J2208
                    strSQ = strSQ & ",J2208 = " & " " & CStr(wJ204801 + wJ204802 + wJ204803 + wJ204804 _
                                                             + wJ204805 + wJ204806 + wJ204807 + wJ204808 _
                                                             + wJ204809 + wJ204810 + wJ204811 + wJ204812 _
                                                             + wJ204813 + wJ204814 + wJ204815)

                    'J2205
                    strSQ = strSQ & ",J2205 = " & " " & CStr(wJ204501 + wJ204502 + wJ204503 + wJ204504 _
                                                             + wJ204505 + wJ204506 + wJ204507 + wJ204508 _
                                                             + wJ204509 + wJ204510 + wJ204511 + wJ204512 _
                                                             + wJ204513 + wJ204514 + wJ204515)
                    'For J06002(Add)(ED)

                    '主キー
                    strSQ += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' The UPDATE's WHERE clause uses tb1's PKSEQ, so only the DIV 04 row that was
                    ' read changes, never its DIV 00 partner. Each row's statement is sent on its
                    ' own as soon as it is built.
                    _database.ExecuteSql(strSQ)
                End While

            End If

            ' This line is reached after every returned row has been updated, or immediately when
            ' the SELECT matched nothing.
            bRet = True

            ' Leaving the Try here still runs the Finally block, so the reader is disposed before
            ' the result is returned.
            Exit Try

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. The SQL text being executed is not included in the new exception.
            Throw New Exception("J06001Z更51 " + ex.Message, ex)
        Finally
            'ＤＢクロ－ズ
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Only reached when no exception escaped, so the value returned here is always True.
        Return bRet
    End Function

End Class
