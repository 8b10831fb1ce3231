' Copies household-member values from the HENY08WK work table into numbered slot columns of
' matching HENY08003 rows. H07更22 selects HENY08003 rows for FiscalYear and PrefectureNumber,
' joins them to each HENY08WK row with the same NENDO, TCD and HCD and a DIV of 15 or less, and
' narrows the insurers by gikbn1. For each joined row it builds one UPDATE keyed on PKSEQ and
' sends it through _database.ExecuteSql while the select reader is still open; the slot it writes
' has the work row's DIV as a two-digit suffix. The reader comes from _database.ExecuteSql2 and is
' disposed in the Finally block whether the loop finishes or fails.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    ''' <summary>
    ''' H07更22
    ''' </summary>
    ''' <remarks></remarks>
    Public Function H07更22(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 throws, which the null check there allows for.
        Dim dr As OdbcDataReader = Nothing
        ' Stays False until the loop finishes; because the Catch always throws, a False value
        ' never reaches the return.
        Dim rtn As Boolean = False

        Dim strSQL As String
        ' Every column gets a tb1_ or tb2_ alias because both tables carry NENDO, TCD, HCD and
        ' DIV, and the reader must tell tb1_DIV from tb2_DIV below.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' H2021 to H2033, like H2201 to H2219 further down, are read only to be written back
        ' unchanged by the UPDATE.
        strSQL += ",tb1.H2021 as tb1_H2021"
        strSQL += ",tb1.H2022 as tb1_H2022"
        strSQL += ",tb1.H2023 as tb1_H2023"
        strSQL += ",tb1.H2031 as tb1_H2031"
        strSQL += ",tb1.H2032 as tb1_H2032"
        strSQL += ",tb1.H2033 as tb1_H2033"
        strSQL += ",tb1.H200101 as tb1_H200101"
        strSQL += ",tb1.H200102 as tb1_H200102"
        strSQL += ",tb1.H200103 as tb1_H200103"
        strSQL += ",tb1.H200104 as tb1_H200104"
        strSQL += ",tb1.H200105 as tb1_H200105"
        strSQL += ",tb1.H200106 as tb1_H200106"
        strSQL += ",tb1.H200107 as tb1_H200107"
        strSQL += ",tb1.H200108 as tb1_H200108"
        strSQL += ",tb1.H200109 as tb1_H200109"
        strSQL += ",tb1.H200110 as tb1_H200110"
        strSQL += ",tb1.H200111 as tb1_H200111"
        strSQL += ",tb1.H200112 as tb1_H200112"
        strSQL += ",tb1.H200113 as tb1_H200113"
        strSQL += ",tb1.H200114 as tb1_H200114"
        strSQL += ",tb1.H200115 as tb1_H200115"
        strSQL += ",tb1.H200201 as tb1_H200201"
        strSQL += ",tb1.H200202 as tb1_H200202"
        strSQL += ",tb1.H200203 as tb1_H200203"
        strSQL += ",tb1.H200204 as tb1_H200204"
        strSQL += ",tb1.H200205 as tb1_H200205"
        strSQL += ",tb1.H200206 as tb1_H200206"
        strSQL += ",tb1.H200207 as tb1_H200207"
        strSQL += ",tb1.H200208 as tb1_H200208"
        strSQL += ",tb1.H200209 as tb1_H200209"
        strSQL += ",tb1.H200210 as tb1_H200210"
        strSQL += ",tb1.H200211 as tb1_H200211"
        strSQL += ",tb1.H200212 as tb1_H200212"
        strSQL += ",tb1.H200213 as tb1_H200213"
        strSQL += ",tb1.H200214 as tb1_H200214"
        strSQL += ",tb1.H200215 as tb1_H200215"
        strSQL += ",tb1.H200301 as tb1_H200301"
        strSQL += ",tb1.H200302 as tb1_H200302"
        strSQL += ",tb1.H200303 as tb1_H200303"
        strSQL += ",tb1.H200304 as tb1_H200304"
        strSQL += ",tb1.H200305 as tb1_H200305"
        strSQL += ",tb1.H200306 as tb1_H200306"
        strSQL += ",tb1.H200307 as tb1_H200307"
        strSQL += ",tb1.H200308 as tb1_H200308"
        strSQL += ",tb1.H200309 as tb1_H200309"
        strSQL += ",tb1.H200310 as tb1_H200310"
        strSQL += ",tb1.H200311 as tb1_H200311"
        strSQL += ",tb1.H200312 as tb1_H200312"
        strSQL += ",tb1.H200313 as tb1_H200313"
        strSQL += ",tb1.H200314 as tb1_H200314"
        strSQL += ",tb1.H200315 as tb1_H200315"
        strSQL += ",tb1.H200401 as tb1_H200401"
        strSQL += ",tb1.H200402 as tb1_H200402"
        strSQL += ",tb1.H200403 as tb1_H200403"
        strSQL += ",tb1.H200404 as tb1_H200404"
        strSQL += ",tb1.H200405 as tb1_H200405"
        strSQL += ",tb1.H200406 as tb1_H200406"
        strSQL += ",tb1.H200407 as tb1_H200407"
        strSQL += ",tb1.H200408 as tb1_H200408"
        strSQL += ",tb1.H200409 as tb1_H200409"
        strSQL += ",tb1.H200410 as tb1_H200410"
        strSQL += ",tb1.H200411 as tb1_H200411"
        strSQL += ",tb1.H200412 as tb1_H200412"
        strSQL += ",tb1.H200413 as tb1_H200413"
        strSQL += ",tb1.H200414 as tb1_H200414"
        strSQL += ",tb1.H200415 as tb1_H200415"
        strSQL += ",tb1.H204001 as tb1_H204001"
        strSQL += ",tb1.H204002 as tb1_H204002"
        strSQL += ",tb1.H204003 as tb1_H204003"
        strSQL += ",tb1.H204004 as tb1_H204004"
        strSQL += ",tb1.H204005 as tb1_H204005"
        strSQL += ",tb1.H204006 as tb1_H204006"
        strSQL += ",tb1.H204007 as tb1_H204007"
        strSQL += ",tb1.H204008 as tb1_H204008"
        strSQL += ",tb1.H204009 as tb1_H204009"
        strSQL += ",tb1.H204010 as tb1_H204010"
        strSQL += ",tb1.H204011 as tb1_H204011"
        strSQL += ",tb1.H204012 as tb1_H204012"
        strSQL += ",tb1.H204013 as tb1_H204013"
        strSQL += ",tb1.H204014 as tb1_H204014"
        strSQL += ",tb1.H204015 as tb1_H204015"
        strSQL += ",tb1.H204101 as tb1_H204101"
        strSQL += ",tb1.H204102 as tb1_H204102"
        strSQL += ",tb1.H204103 as tb1_H204103"
        strSQL += ",tb1.H204104 as tb1_H204104"
        strSQL += ",tb1.H204105 as tb1_H204105"
        strSQL += ",tb1.H204106 as tb1_H204106"
        strSQL += ",tb1.H204107 as tb1_H204107"
        strSQL += ",tb1.H204108 as tb1_H204108"
        strSQL += ",tb1.H204109 as tb1_H204109"
        strSQL += ",tb1.H204110 as tb1_H204110"
        strSQL += ",tb1.H204111 as tb1_H204111"
        strSQL += ",tb1.H204112 as tb1_H204112"
        strSQL += ",tb1.H204113 as tb1_H204113"
        strSQL += ",tb1.H204114 as tb1_H204114"
        strSQL += ",tb1.H204115 as tb1_H204115"
        strSQL += ",tb1.H204201 as tb1_H204201"
        strSQL += ",tb1.H204202 as tb1_H204202"
        strSQL += ",tb1.H204203 as tb1_H204203"
        strSQL += ",tb1.H204204 as tb1_H204204"
        strSQL += ",tb1.H204205 as tb1_H204205"
        strSQL += ",tb1.H204206 as tb1_H204206"
        strSQL += ",tb1.H204207 as tb1_H204207"
        strSQL += ",tb1.H204208 as tb1_H204208"
        strSQL += ",tb1.H204209 as tb1_H204209"
        strSQL += ",tb1.H204210 as tb1_H204210"
        strSQL += ",tb1.H204211 as tb1_H204211"
        strSQL += ",tb1.H204212 as tb1_H204212"
        strSQL += ",tb1.H204213 as tb1_H204213"
        strSQL += ",tb1.H204214 as tb1_H204214"
        strSQL += ",tb1.H204215 as tb1_H204215"
        strSQL += ",tb1.H204301 as tb1_H204301"
        strSQL += ",tb1.H204302 as tb1_H204302"
        strSQL += ",tb1.H204303 as tb1_H204303"
        strSQL += ",tb1.H204304 as tb1_H204304"
        strSQL += ",tb1.H204305 as tb1_H204305"
        strSQL += ",tb1.H204306 as tb1_H204306"
        strSQL += ",tb1.H204307 as tb1_H204307"
        strSQL += ",tb1.H204308 as tb1_H204308"
        strSQL += ",tb1.H204309 as tb1_H204309"
        strSQL += ",tb1.H204310 as tb1_H204310"
        strSQL += ",tb1.H204311 as tb1_H204311"
        strSQL += ",tb1.H204312 as tb1_H204312"
        strSQL += ",tb1.H204313 as tb1_H204313"
        strSQL += ",tb1.H204314 as tb1_H204314"
        strSQL += ",tb1.H204315 as tb1_H204315"
        strSQL += ",tb1.H204401 as tb1_H204401"
        strSQL += ",tb1.H204402 as tb1_H204402"
        strSQL += ",tb1.H204403 as tb1_H204403"
        strSQL += ",tb1.H204404 as tb1_H204404"
        strSQL += ",tb1.H204405 as tb1_H204405"
        strSQL += ",tb1.H204406 as tb1_H204406"
        strSQL += ",tb1.H204407 as tb1_H204407"
        strSQL += ",tb1.H204408 as tb1_H204408"
        strSQL += ",tb1.H204409 as tb1_H204409"
        strSQL += ",tb1.H204410 as tb1_H204410"
        strSQL += ",tb1.H204411 as tb1_H204411"
        strSQL += ",tb1.H204412 as tb1_H204412"
        strSQL += ",tb1.H204413 as tb1_H204413"
        strSQL += ",tb1.H204414 as tb1_H204414"
        strSQL += ",tb1.H204415 as tb1_H204415"
        strSQL += ",tb1.H204601 as tb1_H204601"
        strSQL += ",tb1.H204602 as tb1_H204602"
        strSQL += ",tb1.H204603 as tb1_H204603"
        strSQL += ",tb1.H204604 as tb1_H204604"
        strSQL += ",tb1.H204605 as tb1_H204605"
        strSQL += ",tb1.H204606 as tb1_H204606"
        strSQL += ",tb1.H204607 as tb1_H204607"
        strSQL += ",tb1.H204608 as tb1_H204608"
        strSQL += ",tb1.H204609 as tb1_H204609"
        strSQL += ",tb1.H204610 as tb1_H204610"
        strSQL += ",tb1.H204611 as tb1_H204611"
        strSQL += ",tb1.H204612 as tb1_H204612"
        strSQL += ",tb1.H204613 as tb1_H204613"
        strSQL += ",tb1.H204614 as tb1_H204614"
        strSQL += ",tb1.H204615 as tb1_H204615"
        strSQL += ",tb1.H204701 as tb1_H204701"
        strSQL += ",tb1.H204702 as tb1_H204702"
        strSQL += ",tb1.H204703 as tb1_H204703"
        strSQL += ",tb1.H204704 as tb1_H204704"
        strSQL += ",tb1.H204705 as tb1_H204705"
        strSQL += ",tb1.H204706 as tb1_H204706"
        strSQL += ",tb1.H204707 as tb1_H204707"
        strSQL += ",tb1.H204708 as tb1_H204708"
        strSQL += ",tb1.H204709 as tb1_H204709"
        strSQL += ",tb1.H204710 as tb1_H204710"
        strSQL += ",tb1.H204711 as tb1_H204711"
        strSQL += ",tb1.H204712 as tb1_H204712"
        strSQL += ",tb1.H204713 as tb1_H204713"
        strSQL += ",tb1.H204714 as tb1_H204714"
        strSQL += ",tb1.H204715 as tb1_H204715"
        strSQL += ",tb1.H204801 as tb1_H204801"
        strSQL += ",tb1.H204802 as tb1_H204802"
        strSQL += ",tb1.H204803 as tb1_H204803"
        strSQL += ",tb1.H204804 as tb1_H204804"
        strSQL += ",tb1.H204805 as tb1_H204805"
        strSQL += ",tb1.H204806 as tb1_H204806"
        strSQL += ",tb1.H204807 as tb1_H204807"
        strSQL += ",tb1.H204808 as tb1_H204808"
        strSQL += ",tb1.H204809 as tb1_H204809"
        strSQL += ",tb1.H204810 as tb1_H204810"
        strSQL += ",tb1.H204811 as tb1_H204811"
        strSQL += ",tb1.H204812 as tb1_H204812"
        strSQL += ",tb1.H204813 as tb1_H204813"
        strSQL += ",tb1.H204814 as tb1_H204814"
        strSQL += ",tb1.H204815 as tb1_H204815"
        strSQL += ",tb1.H204901 as tb1_H204901"
        strSQL += ",tb1.H204902 as tb1_H204902"
        strSQL += ",tb1.H204903 as tb1_H204903"
        strSQL += ",tb1.H204904 as tb1_H204904"
        strSQL += ",tb1.H204905 as tb1_H204905"
        strSQL += ",tb1.H204906 as tb1_H204906"
        strSQL += ",tb1.H204907 as tb1_H204907"
        strSQL += ",tb1.H204908 as tb1_H204908"
        strSQL += ",tb1.H204909 as tb1_H204909"
        strSQL += ",tb1.H204910 as tb1_H204910"
        strSQL += ",tb1.H204911 as tb1_H204911"
        strSQL += ",tb1.H204912 as tb1_H204912"
        strSQL += ",tb1.H204913 as tb1_H204913"
        strSQL += ",tb1.H204914 as tb1_H204914"
        strSQL += ",tb1.H204915 as tb1_H204915"
        strSQL += ",tb1.H2201 as tb1_H2201"
        strSQL += ",tb1.H2203 as tb1_H2203"
        strSQL += ",tb1.H2204 as tb1_H2204"
        strSQL += ",tb1.H2207 as tb1_H2207"
        strSQL += ",tb1.H2208 as tb1_H2208"
        strSQL += ",tb1.H2209 as tb1_H2209"
        strSQL += ",tb1.H2211 as tb1_H2211"
        strSQL += ",tb1.H2213 as tb1_H2213"
        strSQL += ",tb1.H2214 as tb1_H2214"
        strSQL += ",tb1.H2217 as tb1_H2217"
        strSQL += ",tb1.H2218 as tb1_H2218"
        strSQL += ",tb1.H2219 as tb1_H2219"
        ' tb2_DIV picks which slot of the tb1 row receives the member values; the remaining tb2
        ' columns are those values.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.H0001 as tb2_H0001"
        strSQL += ",tb2.H0002 as tb2_H0002"
        strSQL += ",tb2.H0003 as tb2_H0003"
        strSQL += ",tb2.H0004 as tb2_H0004"
        strSQL += ",tb2.H0040 as tb2_H0040"
        strSQL += ",tb2.H0042 as tb2_H0042"
        strSQL += ",tb2.H0047 as tb2_H0047"
        strSQL += " from HENY08003 as tb1"
        ' A HENY08003 row joins to as many HENY08WK rows as share its year, prefecture and
        ' insurer, so a row with three member rows appears three times and receives three UPDATEs,
        ' each filling a different slot.
        strSQL += " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear is compared as quoted text, while PrefectureNumber, InsurerNumber and gikbn1
        ' are inlined as bare numbers. Example: with gikbn1 = 0 the second branch fails (0 = 1 is
        ' false) and rows where HCD equals InsurerNumber are kept; with gikbn1 = 1 the first
        ' branch fails and rows whose insurer has SEL = 1 are kept. DIV <= 15 keeps the slot
        ' suffix within 01 to 15, the suffixes of the slot columns named in the select list.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'" & "  and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)) and " & " tb1.NENDO = tb2.NENDO " & " and " & " tb1.TCD = tb2.TCD " & " and " & " tb1.HCD = tb2.HCD " & " and " & " tb2.DIV <= 15"
        Try
            ' ExecuteSql2 hands back an open reader; the UPDATEs below run through ExecuteSql on
            ' the same _database object while this reader is still being read.
            dr = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still returns True.
            If dr.HasRows Then
                While dr.Read
                    Dim INSSQL As String
                    INSSQL = "UPDATE HENY08003 SET "
                    ' Key and header columns are written back with the values just read, so
                    ' only the member slot changes content. Text goes through SqlText.
                    ' Numbers are concatenated bare, so each must be a non-null number for the
                    ' statement to parse.
                    INSSQL += " NENDO =  '" & SqlText(dr!tb1_NENDO) & "'"
                    INSSQL += ",TCD =  " & dr!tb1_TCD
                    INSSQL += ",HCD =  " & dr!tb1_HCD
                    ' This is the tb1 row's own DIV written back, not the slot number, which comes
                    ' from tb2_DIV below.
                    INSSQL += ",DIV =  " & dr!tb1_DIV
                    INSSQL += ",CHKKEY =  '" & SqlText(dr!tb1_CHKKEY) & "'"
                    INSSQL += ",H2021 =  " & dr!tb1_H2021
                    INSSQL += ",H2022 =  " & dr!tb1_H2022
                    INSSQL += ",H2023 =  " & dr!tb1_H2023
                    INSSQL += ",H2031 =  " & dr!tb1_H2031
                    INSSQL += ",H2032 =  " & dr!tb1_H2032
                    INSSQL += ",H2033 =  " & dr!tb1_H2033
                    '世帯員テーブルの内容
                    Dim i1 As Integer
                    ' The reader value is converted implicitly, so a null DIV fails here and
                    ' surfaces through the Catch. Example: DIV 3 formats as "03", so the next
                    ' lines set H200103, H200203, H200303, H200403 and H204003.
                    i1 = dr!tb2_DIV
                    ' The first five member values are text, quoted and passed through SqlText.
                    INSSQL += ",H2001" & i1.ToString("d2") & "='" & SqlText(dr!tb2_H0001) & "'"
                    INSSQL += ",H2002" & i1.ToString("d2") & "='" & SqlText(dr!tb2_H0002) & "'"
                    INSSQL += ",H2003" & i1.ToString("d2") & "='" & SqlText(dr!tb2_H0003) & "'"
                    INSSQL += ",H2004" & i1.ToString("d2") & "='" & SqlText(dr!tb2_H0004) & "'"
                    INSSQL += ",H2040" & i1.ToString("d2") & "='" & SqlText(dr!tb2_H0040) & "'"
                    ' Target and source numbers differ on these two: slot H2041nn takes H0042 and
                    ' H2046nn takes H0047, both inserted unquoted. With DIV 3 they become H204103
                    ' and H204603.
                    INSSQL += ",H2041" & i1.ToString("d2") & "=" & dr!tb2_H0042
                    INSSQL += ",H2046" & i1.ToString("d2") & "=" & dr!tb2_H0047

                    INSSQL += ",H2201 =  " & dr!tb1_H2201
                    INSSQL += ",H2203 =  " & dr!tb1_H2203
                    INSSQL += ",H2204 =  " & dr!tb1_H2204
                    INSSQL += ",H2207 =  " & dr!tb1_H2207
                    INSSQL += ",H2208 =  " & dr!tb1_H2208
                    INSSQL += ",H2209 =  " & dr!tb1_H2209
                    INSSQL += ",H2211 =  " & dr!tb1_H2211
                    INSSQL += ",H2213 =  " & dr!tb1_H2213
                    INSSQL += ",H2214 =  " & dr!tb1_H2214
                    INSSQL += ",H2217 =  " & dr!tb1_H2217
                    INSSQL += ",H2218 =  " & dr!tb1_H2218
                    INSSQL += ",H2219 =  " & dr!tb1_H2219
                    ' PKSEQ alone selects the target row, so the NENDO, TCD and HCD assignments
                    ' above do not change which row is hit; the semicolon ends the single
                    ' statement.
                    INSSQL += " where PKSEQ = " & dr!tb1_PKSEQ & ";"
                    ' Each UPDATE runs as soon as its row is read; this method opens no
                    ' transaction of its own, so whether earlier UPDATEs survive a later failure
                    ' depends on _database.
                    _database.ExecuteSql(INSSQL)
                End While
            End If
            rtn = True
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so the caller can see which step failed and still read the ODBC
            ' or conversion error.
            Throw New Exception("H07更22 " & ex.Message, ex)
        Finally
            ' Disposes the reader on success and on failure; dr is Nothing only when ExecuteSql2
            ' threw before assigning it.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Reached only when no exception occurred, so rtn is True here.
        Return rtn
    End Function

End Class
