Partial Public Class ClsKousinH
    ''' <summary>
    ''' Clears HENY08WK, then copies the year's qualifying HENY101F21 rows into it, one work row per
    ''' source row. It returns True or throws, because any failure is rethrown.
    ''' </summary>
    Public Function H0702更21(gikbn1 As Integer) As Boolean
        ' 初期値
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' rtn is False only until the end of the Try; the catch always rethrows, so the False
        ' value never leaves the method.
        Dim rtn As Boolean = False
        '削除前データ初期
        _database.ExecuteSql("Delete From HENY08WK")
        '新規
        Dim SQL As String = "select "
        ' Each column gets a tb1_ alias, and the loop reads values back by those alias names, so
        ' renaming an alias means changing the matching dr(...) lookup below.
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.H0001 as tb1_H0001"
        SQL &= ",tb1.H0002 as tb1_H0002"
        SQL &= ",tb1.H0003 as tb1_H0003"
        SQL &= ",tb1.H0004 as tb1_H0004"
        SQL &= ",tb1.H0010 as tb1_H0010"
        SQL &= ",tb1.H0011 as tb1_H0011"
        SQL &= ",tb1.H0014 as tb1_H0014"
        SQL &= ",tb1.H0017 as tb1_H0017"
        ' The where clause that follows keeps a source row only when all of these hold: either
        ' gikbn1 is 0 and HCD equals InsurerNumber, or gikbn1 is 1 and the insurer's SEL in 保険者マスタ
        ' is 1; H0010 is not blank; HCD is 300 to 887; DIV is 1 to 30; and its own H0011 or that
        ' of the DIV+30 row is nonzero. For example, a DIV 5 row with H0011 0 is still copied when
        ' the DIV 35 row has H0011 200.
        SQL &= " from HENY101F21 as tb1"
        ' NENDO is compared with the text form of FiscalYear, so the stored NENDO must use the
        ' same text form.
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                     & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                     & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                     & " and   " & gikbn1.ToString & " = 0) or ( " _
                     & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
                     & " and  tb1.H0010<>''" _
                     & " and  tb1.HCD between 300 and 887" _
                     & " and  tb1.DIV between 01 and 30" _
                     & " and  (tb1.H0011<>0 or ( (select H0011 from HENY101F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "
        ' Only the select and the inserts are inside this Try; the delete above runs before it, so
        ' its errors are not wrapped by the catch below.
        Try
            dr = _database.ExecuteSql2(SQL)
            Dim sSQL As String
            ' With no matching rows nothing is inserted, HENY08WK stays empty after the delete,
            ' and the join in H0702更22 then finds nothing to write.
            If dr.HasRows Then
                ' Read moves forward one row per pass and returns False after the last one, so
                ' each qualifying source row produces exactly one work row.
                Do Until dr.Read = False
                    '登録
                    sSQL = "insert into HENY08WK("
                    sSQL &= "  NENDO"
                    sSQL &= " ,TUKI"
                    sSQL &= " ,TCD"
                    sSQL &= " ,HCD"
                    sSQL &= " ,DIV"
                    sSQL &= " ,GYO"
                    sSQL &= " ,CHKKEY"
                    sSQL &= " ,H0001"
                    sSQL &= " ,H0002"
                    sSQL &= " ,H0003"
                    sSQL &= " ,H0004"
                    ' H0040 receives H0010, which the where clause has already required to be
                    ' non-blank.
                    sSQL &= " ,H0040"
                    sSQL &= " ,H0042"
                    sSQL &= " ,H0043"
                    sSQL &= " ,H0044"
                    sSQL &= " ,H0045"
                    sSQL &= " ,H0047"
                    sSQL &= " ,H0048"
                    sSQL &= ")"
                    sSQL &= " values("
                    ' Text columns are wrapped in quotes and passed through SqlText, while TCD and
                    ' HCD go in unquoted as numbers.
                    sSQL &= " " & "'" & SqlText(dr("tb1_NENDO")) & "'"
                    sSQL &= "," & "null"                                '月は後でセット
                    sSQL &= "," & dr("tb1_TCD").ToString
                    sSQL &= "," & dr("tb1_HCD").ToString
                    ' DIV is written as quoted text, so H0702更22 later turns it back into a number
                    ' with CInt to pick the slot.
                    sSQL &= "," & "'" & SqlText(dr("tb1_DIV")) & "'"
                    ' DIV is stored both as DIV and as the row number GYO. H0702更22 later writes
                    ' GYO into HGYO2nn.
                    sSQL &= "," & "'" & SqlText(dr("tb1_DIV")) & "'"
                    sSQL &= "," & "'" & SqlText(dr("tb1_CHKKEY")) & "'"
                    sSQL &= "," & "'" & SqlText(dr("tb1_H0001")) & "'"
                    sSQL &= "," & "'" & SqlText(dr("tb1_H0002")) & "'"
                    sSQL &= "," & "'" & SqlText(dr("tb1_H0003")) & "'"
                    sSQL &= "," & "'" & SqlText(dr("tb1_H0004")) & "'"
                    sSQL &= "," & "'" & SqlText(dr("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 − H0014 plus the companion row's H0011 − H0014.
                    ' For example, 100 − 20 on this row and 50 − 10 on the DIV+30 row give 120.
                    sSQL &= "," & dr("tb1_H0011") - dr("tb1_H0014") + Refer2("HENY101F21", "H0011-H0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0
                    ' H0043, H0044, H0045 and H0048 always start at zero.
                    sSQL &= "," & "0"
                    sSQL &= "," & "0"
                    sSQL &= "," & "0"
                    ' H0017 is stored in H0047.
                    sSQL &= "," & "'" & dr("tb1_H0017") + 0 & "'"
                    sSQL &= "," & "0"
                    sSQL &= ");"
                    ' Each insert runs at once and on its own, so a failure partway leaves the
                    ' rows already inserted in HENY08WK and rethrows with the method prefix.
                    _database.ExecuteSql(sSQL)
                Loop
            End If
            ' This is reached only after the last row has been inserted, including when no rows
            ' matched.
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner one.
            Throw New Exception("H0702更21 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 threw, so it is checked before disposal.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Writes the HENY08WK rows left by H0702更21 into HENY08021, so H0702更21 must run first for the
    ''' same year, prefecture, insurer and gikbn1. The work table is not cleared here.
    ''' </summary>
    Public Function H0702更22(gikbn1 As Integer) As Boolean
        ' 初期値
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        '新規
        Dim SQL As String = "select "
        ' PKSEQ is read so that each update can target exactly one HENY08021 row.
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.H2021 as tb1_H2021"
        SQL &= ",tb1.H2022 as tb1_H2022"
        SQL &= ",tb1.H2023 as tb1_H2023"
        SQL &= ",tb1.H2031 as tb1_H2031"
        SQL &= ",tb1.H2032 as tb1_H2032"
        SQL &= ",tb1.H2033 as tb1_H2033"
        SQL &= ",tb1.H200101 as tb1_H200101"
        SQL &= ",tb1.H200102 as tb1_H200102"
        SQL &= ",tb1.H200103 as tb1_H200103"
        SQL &= ",tb1.H200104 as tb1_H200104"
        SQL &= ",tb1.H200105 as tb1_H200105"
        SQL &= ",tb1.H200106 as tb1_H200106"
        SQL &= ",tb1.H200107 as tb1_H200107"
        SQL &= ",tb1.H200108 as tb1_H200108"
        SQL &= ",tb1.H200109 as tb1_H200109"
        SQL &= ",tb1.H200201 as tb1_H200201"
        SQL &= ",tb1.H200202 as tb1_H200202"
        SQL &= ",tb1.H200203 as tb1_H200203"
        SQL &= ",tb1.H200204 as tb1_H200204"
        SQL &= ",tb1.H200205 as tb1_H200205"
        SQL &= ",tb1.H200206 as tb1_H200206"
        SQL &= ",tb1.H200207 as tb1_H200207"
        SQL &= ",tb1.H200208 as tb1_H200208"
        SQL &= ",tb1.H200209 as tb1_H200209"
        SQL &= ",tb1.H200301 as tb1_H200301"
        SQL &= ",tb1.H200302 as tb1_H200302"
        SQL &= ",tb1.H200303 as tb1_H200303"
        SQL &= ",tb1.H200304 as tb1_H200304"
        SQL &= ",tb1.H200305 as tb1_H200305"
        SQL &= ",tb1.H200306 as tb1_H200306"
        SQL &= ",tb1.H200307 as tb1_H200307"
        SQL &= ",tb1.H200308 as tb1_H200308"
        SQL &= ",tb1.H200309 as tb1_H200309"
        SQL &= ",tb1.H200401 as tb1_H200401"
        SQL &= ",tb1.H200402 as tb1_H200402"
        SQL &= ",tb1.H200403 as tb1_H200403"
        SQL &= ",tb1.H200404 as tb1_H200404"
        SQL &= ",tb1.H200405 as tb1_H200405"
        SQL &= ",tb1.H200406 as tb1_H200406"
        SQL &= ",tb1.H200407 as tb1_H200407"
        SQL &= ",tb1.H200408 as tb1_H200408"
        SQL &= ",tb1.H200409 as tb1_H200409"
        SQL &= ",tb1.H204001 as tb1_H204001"
        SQL &= ",tb1.H204002 as tb1_H204002"
        SQL &= ",tb1.H204003 as tb1_H204003"
        SQL &= ",tb1.H204004 as tb1_H204004"
        SQL &= ",tb1.H204005 as tb1_H204005"
        SQL &= ",tb1.H204006 as tb1_H204006"
        SQL &= ",tb1.H204007 as tb1_H204007"
        SQL &= ",tb1.H204008 as tb1_H204008"
        SQL &= ",tb1.H204009 as tb1_H204009"
        SQL &= ",tb1.HGYO201 as tb1_HGYO201"
        SQL &= ",tb1.HGYO202 as tb1_HGYO202"
        SQL &= ",tb1.HGYO203 as tb1_HGYO203"
        SQL &= ",tb1.HGYO204 as tb1_HGYO204"
        SQL &= ",tb1.HGYO205 as tb1_HGYO205"
        SQL &= ",tb1.HGYO206 as tb1_HGYO206"
        SQL &= ",tb1.HGYO207 as tb1_HGYO207"
        SQL &= ",tb1.HGYO208 as tb1_HGYO208"
        SQL &= ",tb1.HGYO209 as tb1_HGYO209"
        SQL &= ",tb1.H204101 as tb1_H204101"
        SQL &= ",tb1.H204102 as tb1_H204102"
        SQL &= ",tb1.H204103 as tb1_H204103"
        SQL &= ",tb1.H204104 as tb1_H204104"
        SQL &= ",tb1.H204105 as tb1_H204105"
        SQL &= ",tb1.H204106 as tb1_H204106"
        SQL &= ",tb1.H204107 as tb1_H204107"
        SQL &= ",tb1.H204108 as tb1_H204108"
        SQL &= ",tb1.H204109 as tb1_H204109"
        SQL &= ",tb1.H204201 as tb1_H204201"
        SQL &= ",tb1.H204202 as tb1_H204202"
        SQL &= ",tb1.H204203 as tb1_H204203"
        SQL &= ",tb1.H204204 as tb1_H204204"
        SQL &= ",tb1.H204205 as tb1_H204205"
        SQL &= ",tb1.H204206 as tb1_H204206"
        SQL &= ",tb1.H204207 as tb1_H204207"
        SQL &= ",tb1.H204208 as tb1_H204208"
        SQL &= ",tb1.H204209 as tb1_H204209"
        SQL &= ",tb1.H204301 as tb1_H204301"
        SQL &= ",tb1.H204302 as tb1_H204302"
        SQL &= ",tb1.H204303 as tb1_H204303"
        SQL &= ",tb1.H204304 as tb1_H204304"
        SQL &= ",tb1.H204305 as tb1_H204305"
        SQL &= ",tb1.H204306 as tb1_H204306"
        SQL &= ",tb1.H204307 as tb1_H204307"
        SQL &= ",tb1.H204308 as tb1_H204308"
        SQL &= ",tb1.H204309 as tb1_H204309"
        SQL &= ",tb1.H204601 as tb1_H204601"
        SQL &= ",tb1.H204602 as tb1_H204602"
        SQL &= ",tb1.H204603 as tb1_H204603"
        SQL &= ",tb1.H204604 as tb1_H204604"
        SQL &= ",tb1.H204605 as tb1_H204605"
        SQL &= ",tb1.H204606 as tb1_H204606"
        SQL &= ",tb1.H204607 as tb1_H204607"
        SQL &= ",tb1.H204608 as tb1_H204608"
        SQL &= ",tb1.H204609 as tb1_H204609"
        SQL &= ",tb1.H204701 as tb1_H204701"
        SQL &= ",tb1.H204702 as tb1_H204702"
        SQL &= ",tb1.H204703 as tb1_H204703"
        SQL &= ",tb1.H204704 as tb1_H204704"
        SQL &= ",tb1.H204705 as tb1_H204705"
        SQL &= ",tb1.H204706 as tb1_H204706"
        SQL &= ",tb1.H204707 as tb1_H204707"
        SQL &= ",tb1.H204708 as tb1_H204708"
        SQL &= ",tb1.H204709 as tb1_H204709"
        SQL &= ",tb1.H2171 as tb1_H2171"
        SQL &= ",tb1.H2173 as tb1_H2173"
        SQL &= ",tb1.H2177 as tb1_H2177"
        SQL &= ",tb1.H2181 as tb1_H2181"
        SQL &= ",tb1.H2183 as tb1_H2183"
        SQL &= ",tb1.H2187 as tb1_H2187"
        ' The tb2 columns come from the HENY08WK work row: its DIV chooses the slot, and its other
        ' values fill that slot's columns.
        SQL &= ",tb2.DIV as tb2_DIV"
        SQL &= ",tb2.H0001 as tb2_H0001"
        SQL &= ",tb2.H0002 as tb2_H0002"
        SQL &= ",tb2.H0003 as tb2_H0003"
        SQL &= ",tb2.H0004 as tb2_H0004"
        SQL &= ",tb2.H0040 as tb2_H0040"
        SQL &= ",tb2.GYO as tb2_GYO"
        SQL &= ",tb2.H0042 as tb2_H0042"
        SQL &= ",tb2.H0047 as tb2_H0047"
        SQL &= " from HENY08021 as tb1"
        ' The join uses year, prefecture and insurer only. Each HENY08021 row therefore pairs with
        ' every work row of its insurer, and the same row is updated once per pair.
        SQL &= " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The insurer filter repeats the gikbn1 logic of H0702更21. The condition tb2.DIV <= 9
        ' keeps only work rows for slots 1 to 9, because the slot columns run only from 01 to 09,
        ' so work rows with DIV 10 to 30 are never written to HENY08021.
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                     & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                     & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                     & " and   " & gikbn1.ToString & " = 0) or ( " _
                     & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) and " _
                     & " tb1.NENDO = tb2.NENDO " _
                     & " and  tb1.TCD = tb2.TCD " _
                     & " and  tb1.HCD = tb2.HCD " _
                     & " and  tb2.DIV <= 9"
        Try
            dr = _database.ExecuteSql2(SQL)
            Dim sSQL As String
            ' When no work row joins, no HENY08021 row changes and the method still returns True.
            If dr.HasRows Then
                Do Until dr.Read = False
                    ' Each UPDATE rewrites the non-slot columns with the values read, then fills
                    ' only slot nn. Earlier slots of the same row are therefore left as they are.
                    sSQL = "UPDATE HENY08021 SET "
                    ' NENDO and CHKKEY pass through SqlText before quoting, while the numeric
                    ' columns are concatenated as read.
                    sSQL &= " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    sSQL &= ",TCD =  " & dr("tb1_TCD")
                    sSQL &= ",HCD =  " & dr("tb1_HCD")
                    ' This DIV is HENY08021's own DIV, not the work row's DIV that picks the slot.
                    sSQL &= ",DIV =  " & dr("tb1_DIV")
                    sSQL &= ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"
                    sSQL &= ",H2021 =  " & dr("tb1_H2021")
                    sSQL &= ",H2022 =  " & dr("tb1_H2022")
                    sSQL &= ",H2023 =  " & dr("tb1_H2023")
                    sSQL &= ",H2031 =  " & dr("tb1_H2031")
                    sSQL &= ",H2032 =  " & dr("tb1_H2032")
                    sSQL &= ",H2033 =  " & dr("tb1_H2033")
                    ' DIV picks the two-digit slot. For example, DIV 3 gives "03", so H0001 lands
                    ' in H200103.
                    Dim i As Integer = CInt(dr("tb2_DIV"))
                    ' CInt turns the text DIV back into a number and ToString("d2") pads it to two
                    ' digits; since the work rows hold DIV 1 to 30 and the join keeps DIV <= 9, i
                    ' runs from 1 to 9.
                    sSQL &= ",H2001" & i.ToString("d2") & "='" & SqlText(dr("tb2_H0001")) & "'"
                    sSQL &= ",H2002" & i.ToString("d2") & "='" & SqlText(dr("tb2_H0002")) & "'"
                    sSQL &= ",H2003" & i.ToString("d2") & "='" & SqlText(dr("tb2_H0003")) & "'"
                    sSQL &= ",H2004" & i.ToString("d2") & "='" & SqlText(dr("tb2_H0004")) & "'"
                    sSQL &= ",H2040" & i.ToString("d2") & "='" & SqlText(dr("tb2_H0040")) & "'"
                    ' GYO goes in without quotes, unlike the five text slot columns above, so its
                    ' stored DIV text, such as 03, is read as a number.
                    sSQL &= ",HGYO2" & i.ToString("d2") & "=" & dr("tb2_GYO")
                    ' H0042 is written to H2041nn and H0047 to H2046nn.
                    sSQL &= ",H2041" & i.ToString("d2") & "=" & dr("tb2_H0042")
                    ' H0702更21 built H0042 from the H0011 − H0014 sums and H0047 from H0017, so
                    ' these slot values depend on both methods running in order.
                    sSQL &= ",H2046" & i.ToString("d2") & "=" & dr("tb2_H0047")
                    ' The six totals are written back with the values read, so this method leaves
                    ' them unchanged; H0702更23 writes new values into these columns.
                    sSQL &= ",H2171 =  " & dr("tb1_H2171")
                    sSQL &= ",H2173 =  " & dr("tb1_H2173")
                    sSQL &= ",H2177 =  " & dr("tb1_H2177")
                    sSQL &= ",H2181 =  " & dr("tb1_H2181")
                    sSQL &= ",H2183 =  " & dr("tb1_H2183")
                    sSQL &= ",H2187 =  " & dr("tb1_H2187")
                    ' PKSEQ identifies the single HENY08021 row to change.
                    sSQL &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each update runs at once; if one fails, the rows already updated keep their
                    ' new slot values and the error is rethrown with the method prefix.
                    _database.ExecuteSql(sSQL)
                Loop
            End If
            ' This is set only after the loop ends without an exception.
            rtn = True
        Catch ex As Exception
            Throw New Exception("H0702更22 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' As in H0702更21, this is True whenever the method returns normally.
        Return rtn
    End Function
End Class
