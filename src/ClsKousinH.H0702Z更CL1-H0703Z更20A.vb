' Resets, renumbers and copies rows of the HENY08 tables. Each method reads one result set with
' _database.ExecuteSql2, then issues one UPDATE or INSERT per row read through
' _database.ExecuteSql. Two methods share a scope rule built from the class members FiscalYear,
' PrefectureNumber and InsurerNumber plus a gikbn1 flag. That rule picks the rows in HENY08021A to
' blank out, or the rows in HENY08011A whose gIDX-numbered column slot is copied into HENY08WK2.
' The third method numbers the HENY08WK rows within each HCD into DIV. Every method returns True
' on success, and on failure disposes its reader and rethrows with its own name prefixed.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' 事業所情報更新
    ''' </summary>
    ''' <returns></returns>
    Public Function H0702Z更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Finds the HENY08021A rows in scope and rewrites each one by its PKSEQ. The text columns
        ' H2001xx to H2004xx and H2040xx become empty strings. The numeric columns HGYO2xx,
        ' H2041xx, H2042xx, H2043xx, H2046xx and H2047xx become 0, for suffixes 01 to 09. NENDO,
        ' TCD, HCD and DIV are written back with the values just read, so those columns keep their
        ' contents.
        Dim dR As OdbcDataReader
        Dim wSql As String

        ' Set before the query, but any failure leaves through the Throw in Catch, so a caller
        ' gets either True or an exception, not False.
        H0702Z更CL1 = False
        ' Initialised so the Finally check still works when ExecuteSql2 throws before assigning a
        ' reader.
        dR = Nothing
        ' Every column is aliased with a tb1_ prefix, and the reader lookups below use those
        ' aliases rather than the table's own names.
        wSql = "select "
        wSql = wSql & " tb1.PKSEQ as tb1_PKSEQ"
        wSql = wSql & ",tb1.NENDO as tb1_NENDO"
        wSql = wSql & ",tb1.TUKI as tb1_TUKI"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        wSql = wSql & ",tb1.DIV as tb1_DIV"
        wSql = wSql & ",tb1.H200101 as tb1_H200101"
        wSql = wSql & ",tb1.H200102 as tb1_H200102"
        wSql = wSql & ",tb1.H200103 as tb1_H200103"
        wSql = wSql & ",tb1.H200104 as tb1_H200104"
        wSql = wSql & ",tb1.H200105 as tb1_H200105"
        wSql = wSql & ",tb1.H200106 as tb1_H200106"
        wSql = wSql & ",tb1.H200107 as tb1_H200107"
        wSql = wSql & ",tb1.H200108 as tb1_H200108"
        wSql = wSql & ",tb1.H200109 as tb1_H200109"
        wSql = wSql & ",tb1.H200201 as tb1_H200201"
        wSql = wSql & ",tb1.H200202 as tb1_H200202"
        wSql = wSql & ",tb1.H200203 as tb1_H200203"
        wSql = wSql & ",tb1.H200204 as tb1_H200204"
        wSql = wSql & ",tb1.H200205 as tb1_H200205"
        wSql = wSql & ",tb1.H200206 as tb1_H200206"
        wSql = wSql & ",tb1.H200207 as tb1_H200207"
        wSql = wSql & ",tb1.H200208 as tb1_H200208"
        wSql = wSql & ",tb1.H200209 as tb1_H200209"
        wSql = wSql & ",tb1.H200301 as tb1_H200301"
        wSql = wSql & ",tb1.H200302 as tb1_H200302"
        wSql = wSql & ",tb1.H200303 as tb1_H200303"
        wSql = wSql & ",tb1.H200304 as tb1_H200304"
        wSql = wSql & ",tb1.H200305 as tb1_H200305"
        wSql = wSql & ",tb1.H200306 as tb1_H200306"
        wSql = wSql & ",tb1.H200307 as tb1_H200307"
        wSql = wSql & ",tb1.H200308 as tb1_H200308"
        wSql = wSql & ",tb1.H200309 as tb1_H200309"
        wSql = wSql & ",tb1.H200401 as tb1_H200401"
        wSql = wSql & ",tb1.H200402 as tb1_H200402"
        wSql = wSql & ",tb1.H200403 as tb1_H200403"
        wSql = wSql & ",tb1.H200404 as tb1_H200404"
        wSql = wSql & ",tb1.H200405 as tb1_H200405"
        wSql = wSql & ",tb1.H200406 as tb1_H200406"
        wSql = wSql & ",tb1.H200407 as tb1_H200407"
        wSql = wSql & ",tb1.H200408 as tb1_H200408"
        wSql = wSql & ",tb1.H200409 as tb1_H200409"
        wSql = wSql & ",tb1.H204001 as tb1_H204001"
        wSql = wSql & ",tb1.H204002 as tb1_H204002"
        wSql = wSql & ",tb1.H204003 as tb1_H204003"
        wSql = wSql & ",tb1.H204004 as tb1_H204004"
        wSql = wSql & ",tb1.H204005 as tb1_H204005"
        wSql = wSql & ",tb1.H204006 as tb1_H204006"
        wSql = wSql & ",tb1.H204007 as tb1_H204007"
        wSql = wSql & ",tb1.H204008 as tb1_H204008"
        wSql = wSql & ",tb1.H204009 as tb1_H204009"
        wSql = wSql & ",tb1.HGYO201 as tb1_HGYO201"
        wSql = wSql & ",tb1.HGYO202 as tb1_HGYO202"
        wSql = wSql & ",tb1.HGYO203 as tb1_HGYO203"
        wSql = wSql & ",tb1.HGYO204 as tb1_HGYO204"
        wSql = wSql & ",tb1.HGYO205 as tb1_HGYO205"
        wSql = wSql & ",tb1.HGYO206 as tb1_HGYO206"
        wSql = wSql & ",tb1.HGYO207 as tb1_HGYO207"
        wSql = wSql & ",tb1.HGYO208 as tb1_HGYO208"
        wSql = wSql & ",tb1.HGYO209 as tb1_HGYO209"
        wSql = wSql & ",tb1.H204101 as tb1_H204101"
        wSql = wSql & ",tb1.H204102 as tb1_H204102"
        wSql = wSql & ",tb1.H204103 as tb1_H204103"
        wSql = wSql & ",tb1.H204104 as tb1_H204104"
        wSql = wSql & ",tb1.H204105 as tb1_H204105"
        wSql = wSql & ",tb1.H204106 as tb1_H204106"
        wSql = wSql & ",tb1.H204107 as tb1_H204107"
        wSql = wSql & ",tb1.H204108 as tb1_H204108"
        wSql = wSql & ",tb1.H204109 as tb1_H204109"
        wSql = wSql & ",tb1.H204201 as tb1_H204201"
        wSql = wSql & ",tb1.H204202 as tb1_H204202"
        wSql = wSql & ",tb1.H204203 as tb1_H204203"
        wSql = wSql & ",tb1.H204204 as tb1_H204204"
        wSql = wSql & ",tb1.H204205 as tb1_H204205"
        wSql = wSql & ",tb1.H204206 as tb1_H204206"
        wSql = wSql & ",tb1.H204207 as tb1_H204207"
        wSql = wSql & ",tb1.H204208 as tb1_H204208"
        wSql = wSql & ",tb1.H204209 as tb1_H204209"
        wSql = wSql & ",tb1.H204301 as tb1_H204301"
        wSql = wSql & ",tb1.H204302 as tb1_H204302"
        wSql = wSql & ",tb1.H204303 as tb1_H204303"
        wSql = wSql & ",tb1.H204304 as tb1_H204304"
        wSql = wSql & ",tb1.H204305 as tb1_H204305"
        wSql = wSql & ",tb1.H204306 as tb1_H204306"
        wSql = wSql & ",tb1.H204307 as tb1_H204307"
        wSql = wSql & ",tb1.H204308 as tb1_H204308"
        wSql = wSql & ",tb1.H204309 as tb1_H204309"
        wSql = wSql & ",tb1.H204601 as tb1_H204601"
        wSql = wSql & ",tb1.H204602 as tb1_H204602"
        wSql = wSql & ",tb1.H204603 as tb1_H204603"
        wSql = wSql & ",tb1.H204604 as tb1_H204604"
        wSql = wSql & ",tb1.H204605 as tb1_H204605"
        wSql = wSql & ",tb1.H204606 as tb1_H204606"
        wSql = wSql & ",tb1.H204607 as tb1_H204607"
        wSql = wSql & ",tb1.H204608 as tb1_H204608"
        wSql = wSql & ",tb1.H204609 as tb1_H204609"
        wSql = wSql & ",tb1.H204701 as tb1_H204701"
        wSql = wSql & ",tb1.H204702 as tb1_H204702"
        wSql = wSql & ",tb1.H204703 as tb1_H204703"
        wSql = wSql & ",tb1.H204704 as tb1_H204704"
        wSql = wSql & ",tb1.H204705 as tb1_H204705"
        wSql = wSql & ",tb1.H204706 as tb1_H204706"
        wSql = wSql & ",tb1.H204707 as tb1_H204707"
        wSql = wSql & ",tb1.H204708 as tb1_H204708"
        wSql = wSql & ",tb1.H204709 as tb1_H204709"
        wSql = wSql & " from HENY08021A as tb1"
        ' Scope rule: NENDO must equal FiscalYear and TCD must equal PrefectureNumber. Then gikbn1
        ' = 0 keeps only HCD = InsurerNumber, while gikbn1 = 1 takes every HCD whose 保険者マスタ row
        ' for the same TCD and HCD has SEL = 1. Any other gikbn1 value matches nothing. An insurer
        ' with no master row yields a null SEL and is therefore excluded under gikbn1 = 1.
        wSql = wSql & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString() & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and " & "  " & gikbn1.ToString() & " = 0" & ") or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString() & "= 1" & ")) "
        Try
            Dim wUpdSql As String
            ' The reader stays open for the whole loop, and each matching row is updated as soon
            ' as it is read.
            dR = _database.ExecuteSql2(wSql)
            If dR.HasRows Then
                While dR.Read
                    wUpdSql = "UPDATE HENY08021A SET "
                    ' The NENDO text passes through SqlText before being placed between quotes;
                    ' TCD, HCD and DIV are concatenated unquoted, so they are written as numbers.
                    wUpdSql = wUpdSql + " NENDO =  '" & SqlText(dR("tb1_NENDO")) & "'"
                    wUpdSql = wUpdSql + ",TCD =  " & dR("tb1_TCD")
                    wUpdSql = wUpdSql + ",HCD =  " & dR("tb1_HCD")
                    wUpdSql = wUpdSql + ",DIV =  " & dR("tb1_DIV")
                    wUpdSql = wUpdSql & ",H200101 =  ''"
                    wUpdSql = wUpdSql & ",H200102 =  ''"
                    wUpdSql = wUpdSql & ",H200103 =  ''"
                    wUpdSql = wUpdSql & ",H200104 =  ''"
                    wUpdSql = wUpdSql & ",H200105 =  ''"
                    wUpdSql = wUpdSql & ",H200106 =  ''"
                    wUpdSql = wUpdSql & ",H200107 =  ''"
                    wUpdSql = wUpdSql & ",H200108 =  ''"
                    wUpdSql = wUpdSql & ",H200109 =  ''"
                    wUpdSql = wUpdSql & ",H200201 =  ''"
                    wUpdSql = wUpdSql & ",H200202 =  ''"
                    wUpdSql = wUpdSql & ",H200203 =  ''"
                    wUpdSql = wUpdSql & ",H200204 =  ''"
                    wUpdSql = wUpdSql & ",H200205 =  ''"
                    wUpdSql = wUpdSql & ",H200206 =  ''"
                    wUpdSql = wUpdSql & ",H200207 =  ''"
                    wUpdSql = wUpdSql & ",H200208 =  ''"
                    wUpdSql = wUpdSql & ",H200209 =  ''"
                    wUpdSql = wUpdSql & ",H200301 =  ''"
                    wUpdSql = wUpdSql & ",H200302 =  ''"
                    wUpdSql = wUpdSql & ",H200303 =  ''"
                    wUpdSql = wUpdSql & ",H200304 =  ''"
                    wUpdSql = wUpdSql & ",H200305 =  ''"
                    wUpdSql = wUpdSql & ",H200306 =  ''"
                    wUpdSql = wUpdSql & ",H200307 =  ''"
                    wUpdSql = wUpdSql & ",H200308 =  ''"
                    wUpdSql = wUpdSql & ",H200309 =  ''"
                    wUpdSql = wUpdSql & ",H200401 =  ''"
                    wUpdSql = wUpdSql & ",H200402 =  ''"
                    wUpdSql = wUpdSql & ",H200403 =  ''"
                    wUpdSql = wUpdSql & ",H200404 =  ''"
                    wUpdSql = wUpdSql & ",H200405 =  ''"
                    wUpdSql = wUpdSql & ",H200406 =  ''"
                    wUpdSql = wUpdSql & ",H200407 =  ''"
                    wUpdSql = wUpdSql & ",H200408 =  ''"
                    wUpdSql = wUpdSql & ",H200409 =  ''"
                    wUpdSql = wUpdSql & ",H204001 =  ''"
                    wUpdSql = wUpdSql & ",H204002 =  ''"
                    wUpdSql = wUpdSql & ",H204003 =  ''"
                    wUpdSql = wUpdSql & ",H204004 =  ''"
                    wUpdSql = wUpdSql & ",H204005 =  ''"
                    wUpdSql = wUpdSql & ",H204006 =  ''"
                    wUpdSql = wUpdSql & ",H204007 =  ''"
                    wUpdSql = wUpdSql & ",H204008 =  ''"
                    wUpdSql = wUpdSql & ",H204009 =  ''"
                    ' From here on, each numeric column gets the literal 0, appended to the
                    ' statement as the text 0.
                    wUpdSql = wUpdSql & ",HGYO201 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO202 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO203 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO204 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO205 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO206 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO207 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO208 =  " & 0
                    wUpdSql = wUpdSql & ",HGYO209 =  " & 0
                    wUpdSql = wUpdSql & ",H204101 =  " & 0
                    wUpdSql = wUpdSql & ",H204102 =  " & 0
                    wUpdSql = wUpdSql & ",H204103 =  " & 0
                    wUpdSql = wUpdSql & ",H204104 =  " & 0
                    wUpdSql = wUpdSql & ",H204105 =  " & 0
                    wUpdSql = wUpdSql & ",H204106 =  " & 0
                    wUpdSql = wUpdSql & ",H204107 =  " & 0
                    wUpdSql = wUpdSql & ",H204108 =  " & 0
                    wUpdSql = wUpdSql & ",H204109 =  " & 0
                    wUpdSql = wUpdSql & ",H204201 =  " & 0
                    wUpdSql = wUpdSql & ",H204202 =  " & 0
                    wUpdSql = wUpdSql & ",H204203 =  " & 0
                    wUpdSql = wUpdSql & ",H204204 =  " & 0
                    wUpdSql = wUpdSql & ",H204205 =  " & 0
                    wUpdSql = wUpdSql & ",H204206 =  " & 0
                    wUpdSql = wUpdSql & ",H204207 =  " & 0
                    wUpdSql = wUpdSql & ",H204208 =  " & 0
                    wUpdSql = wUpdSql & ",H204209 =  " & 0
                    wUpdSql = wUpdSql & ",H204301 =  " & 0
                    wUpdSql = wUpdSql & ",H204302 =  " & 0
                    wUpdSql = wUpdSql & ",H204303 =  " & 0
                    wUpdSql = wUpdSql & ",H204304 =  " & 0
                    wUpdSql = wUpdSql & ",H204305 =  " & 0
                    wUpdSql = wUpdSql & ",H204306 =  " & 0
                    wUpdSql = wUpdSql & ",H204307 =  " & 0
                    wUpdSql = wUpdSql & ",H204308 =  " & 0
                    wUpdSql = wUpdSql & ",H204309 =  " & 0
                    wUpdSql = wUpdSql & ",H204601 =  " & 0
                    wUpdSql = wUpdSql & ",H204602 =  " & 0
                    wUpdSql = wUpdSql & ",H204603 =  " & 0
                    wUpdSql = wUpdSql & ",H204604 =  " & 0
                    wUpdSql = wUpdSql & ",H204605 =  " & 0
                    wUpdSql = wUpdSql & ",H204606 =  " & 0
                    wUpdSql = wUpdSql & ",H204607 =  " & 0
                    wUpdSql = wUpdSql & ",H204608 =  " & 0
                    wUpdSql = wUpdSql & ",H204609 =  " & 0
                    wUpdSql = wUpdSql & ",H204701 =  " & 0
                    wUpdSql = wUpdSql & ",H204702 =  " & 0
                    wUpdSql = wUpdSql & ",H204703 =  " & 0
                    wUpdSql = wUpdSql & ",H204704 =  " & 0
                    wUpdSql = wUpdSql & ",H204705 =  " & 0
                    wUpdSql = wUpdSql & ",H204706 =  " & 0
                    wUpdSql = wUpdSql & ",H204707 =  " & 0
                    wUpdSql = wUpdSql & ",H204708 =  " & 0
                    wUpdSql = wUpdSql & ",H204709 =  " & 0
                    ' The update is aimed at the row just read through its PKSEQ value and runs
                    ' immediately, one statement per row.
                    wUpdSql = wUpdSql + " where PKSEQ = " & dR("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(wUpdSql)
                End While
            End If
            '正常終了
            H0702Z更CL1 = True
        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the original error as the
            ' inner exception; rows already updated before the error are not rolled back by this
            ' method.
            Throw New Exception("H0702Z更CL1 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released even when an update
            ' throws midway through the loop.
            If dR IsNot Nothing Then dR.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' 価格表更新
    ''' </summary>
    ''' <returns></returns>
    Public Function H0702更ST() As Boolean
        ' Numbers the rows of HENY08WK within each HCD group, writing 1, 2, 3 and so on into DIV
        ' and restarting at 1 whenever HCD changes. Unlike the other two methods it applies no
        ' year, prefecture or insurer filter, so it covers every row of the table.
        Dim dR As OdbcDataReader
        Dim wSql As String
        Dim wUpdSql As String

        H0702更ST = False
        dR = Nothing

        '価格表(エラーデータ)
        wSql = "select "
        wSql = wSql & "tb1.NENDO as tb1_NENDO"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        wSql = wSql & ",tb1.DIV as tb1_DIV"
        wSql = wSql & ",tb1.GYO as tb1_GYO"
        wSql = wSql & ",tb1.CHKKEY as tb1_CHKKEY"
        wSql = wSql & " from HENY08WK as tb1"
        ' The ordering is what makes the numbering correct. HCD comes first so each group is read
        ' contiguously; H0042 descending, then H0001 and GYO, decide which row receives which
        ' number inside a group.
        wSql = wSql & " order by tb1.HCD,tb1.H0042 desc,tb1.H0001,tb1.GYO;"
        ' wIDX holds the HCD of the previous row and wDIV the running number. Starting wIDX at 0
        ' makes the first row open a new group; if the first HCD were 0, the Else branch gives 0 +
        ' 1 = 1, so the result is the same.
        Dim wIDX As Integer = 0
        Dim wDIV As Integer = 0
        Try
            dR = _database.ExecuteSql2(wSql)
            If dR.HasRows Then
                While dR.Read
                    ' Example: HCD values 301, 301, 301, 302 in read order receive DIV 1, 2, 3, 1.
                    ' The reader value is compared with and assigned to an Integer through
                    ' implicit conversion.
                    If wIDX <> dR("tb1_HCD") Then
                        wIDX = dR("tb1_HCD")
                        wDIV = 1
                    Else
                        wDIV = wDIV + 1
                    End If
                    wUpdSql = "UPDATE HENY08WK SET "
                    wUpdSql = wUpdSql & " DIV =  " & wDIV
                    ' Rows are matched by CHKKEY, so rows that share a CHKKEY all end up with the
                    ' DIV of whichever of them is read last.
                    wUpdSql = wUpdSql + " where CHKKEY ='" & SqlText(dR("tb1_CHKKEY")) & "';"
                    _database.ExecuteSql(wUpdSql)
                End While
            End If
            '正常終了
            H0702更ST = True
        Catch ex As Exception
            ' Same wrapping as the other methods: name prefix, original as inner exception,
            ' earlier updates left in place.
            Throw New Exception("H0702更ST " & ex.Message, ex)
        Finally
            If dR IsNot Nothing Then dR.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' 施術記録録更新(はり・きゅう)
    ''' </summary>
    ''' <param name="gIDX">はり・きゅうの商品IDX</param>
    ''' <returns></returns>
    Public Function H0703Z更20A(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        ' Copies one column slot, chosen by gIDX, of the in-scope HENY08011A rows into new
        ' HENY08WK2 rows. H2001xx to H2004xx map to H0001 to H0004, H2040xx to H0040, H2041xx to
        ' H0042, H2043xx to H0044 and H2047xx to H0048, with HGYO2xx going to GYO. Rows are only
        ' inserted, so each call appends another set.
        Dim dR As OdbcDataReader
        Dim wSql As String

        H0703Z更20A = False
        dR = Nothing
        wSql = "select "
        wSql = wSql & " tb1.NENDO as tb1_NENDO"
        wSql = wSql & ",tb1.TUKI as tb1_TUKI"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        ' gIDX becomes a two-digit suffix of each column name; for example, gIDX = 3 selects
        ' HGYO203, H200103 and so on. The alias drops the suffix, so the reader code below is the
        ' same for every slot.
        wSql = wSql & ",tb1.HGYO2" & gIDX.ToString("d2") & " as tb1_HGYO2"
        wSql = wSql & ",tb1.CHKKEY as tb1_CHKKEY"
        wSql = wSql & ",tb1.H2001" & gIDX.ToString("d2") & " as tb1_H2001"
        wSql = wSql & ",tb1.H2002" & gIDX.ToString("d2") & " as tb1_H2002"
        wSql = wSql & ",tb1.H2003" & gIDX.ToString("d2") & " as tb1_H2003"
        wSql = wSql & ",tb1.H2004" & gIDX.ToString("d2") & " as tb1_H2004"
        wSql = wSql & ",tb1.H2040" & gIDX.ToString("d2") & " as tb1_H2040"
        wSql = wSql & ",tb1.H2041" & gIDX.ToString("d2") & " as tb1_H2041"
        wSql = wSql & ",tb1.H2043" & gIDX.ToString("d2") & " as tb1_H2043"
        wSql = wSql & ",tb1.H2047" & gIDX.ToString("d2") & " as tb1_H2047"
        wSql = wSql & " from HENY08011A as tb1"
        ' Same scope rule as H0702Z更CL1, plus two conditions: the slot's H2001xx must be non-empty
        ' and HCD must lie between 300 and 887 inclusive. Format 00 gives the same digits as d2
        ' for gIDX 0 to 99, so the filter names the same column as the select list.
        wSql = wSql & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString() & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and " & "  " & gikbn1.ToString() & " = 0" & ") or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString() & " = 1))  and  tb1.H2001" & gIDX.ToString("00") & " <> '' And tb1.HCD between 300 And 887 "
        Try
            Dim wInsSql As String
            dR = _database.ExecuteSql2(wSql)
            If dR.HasRows Then
                While dR.Read
                    wInsSql = "insert into HENY08WK2("
                    wInsSql = wInsSql & "  NENDO"
                    wInsSql = wInsSql & " ,TUKI"
                    wInsSql = wInsSql & " ,TCD"
                    wInsSql = wInsSql & " ,HCD"
                    wInsSql = wInsSql & " ,DIV"
                    wInsSql = wInsSql & " ,GYO"
                    wInsSql = wInsSql & " ,CHKKEY"
                    wInsSql = wInsSql & " ,H0001"
                    wInsSql = wInsSql & " ,H0002"
                    wInsSql = wInsSql & " ,H0003"
                    wInsSql = wInsSql & " ,H0004"
                    wInsSql = wInsSql & " ,H0040"
                    wInsSql = wInsSql & " ,H0042"
                    wInsSql = wInsSql & " ,H0044"
                    wInsSql = wInsSql & " ,H0048"
                    wInsSql = wInsSql & ")"
                    wInsSql = wInsSql & " values("
                    wInsSql = wInsSql + " '" & SqlText(dR("tb1_NENDO")) & "'"
                    ' TUKI is inserted as null on every row rather than taken from the value read
                    ' above.
                    wInsSql = wInsSql & ",null"
                    wInsSql = wInsSql & "," & dR("tb1_TCD").ToString()
                    wInsSql = wInsSql & "," & dR("tb1_HCD").ToString()
                    ' DIV is written as the constant 01, which the database reads as the number 1,
                    ' for every inserted row.
                    wInsSql = wInsSql & ",01"
                    ' GYO takes the slot's HGYO2xx value and is inserted as quoted text after
                    ' passing through SqlText.
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_HGYO2")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_CHKKEY")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2001")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2002")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2003")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2004")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2040")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2041")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2043")) & "'"
                    wInsSql = wInsSql + ",'" & SqlText(dR("tb1_H2047")) & "'"
                    wInsSql = wInsSql & ");"
                    ' One insert is executed per read row, while the reader is still open.
                    _database.ExecuteSql(wInsSql)
                End While
            End If
            '正常終了
            H0703Z更20A = True
        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed; rows inserted before it stay
            ' in HENY08WK2.
            Throw New Exception("H0703Z更20A " & ex.Message, ex)
        Finally
            If dR IsNot Nothing Then dR.Dispose()
        End Try
    End Function
End Class
