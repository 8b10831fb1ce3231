Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinH

#Region "H05更"
    ''' <summary>
    ''' 	H05更
    ''' </summary>
    ''' <returns></returns>
    Public Function H05更(Category As Integer) As Boolean

        ' Reads the HENY06 records chosen by FiscalYear, PrefectureNumber and Category, then
        ' recomputes quantities, per-item depreciation and their total. Each record is written
        ' back by its PKSEQ. Returns True when every statement succeeded and throws otherwise.
        Dim dr As OdbcDataReader = Nothing
        ' rtn stays False until the loop has run to its end. It is set True only after the last
        ' UPDATE, so the method has no path that leaves it True after a partial run.
        Dim rtn As Boolean = False
        ' The query is built by appending to this "select " prefix: the select list first, then
        ' FROM, then WHERE. It is executed once, below.
        Dim strSQL As String = "select "

        ' PKSEQ is the one selected column that the SET list never names. The loop reads it only
        ' for the closing WHERE of each UPDATE. It has no leading comma because it is the first
        ' item after "select ".
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO and CHKKEY are written back quoted through ToSqlText. TCD, HCD and DIV are
        ' concatenated bare.
        strSQL += ",tb1.NENDO as tb1_NENDO"
        ' TUKI is selected, but the loop never reads its alias and the SET list never names it, so
        ' the UPDATE leaves TUKI as stored.
        strSQL += ",tb1.TUKI as tb1_TUKI"
        ' TCD is also filtered against PrefectureNumber in WHERE. The 保険者マスタ subquery joins on it
        ' through tb1.TCD.
        strSQL += ",tb1.TCD as tb1_TCD"
        ' HCD both picks the Category branch and is limited by the 300 to 887 range in WHERE.
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        ' CHKKEY travels back through ToSqlText, so any single quote in it is doubled in the
        ' UPDATE text.
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' H001101 to H001117 are concatenated back unquoted, exactly as the reader returns them,
        ' so they end with the values they had.
        strSQL += ",tb1.H001101 as tb1_H001101"
        strSQL += ",tb1.H001102 as tb1_H001102"
        strSQL += ",tb1.H001103 as tb1_H001103"
        strSQL += ",tb1.H001104 as tb1_H001104"
        strSQL += ",tb1.H001105 as tb1_H001105"
        strSQL += ",tb1.H001106 as tb1_H001106"
        strSQL += ",tb1.H001107 as tb1_H001107"
        strSQL += ",tb1.H001108 as tb1_H001108"
        strSQL += ",tb1.H001109 as tb1_H001109"
        strSQL += ",tb1.H001110 as tb1_H001110"
        strSQL += ",tb1.H001111 as tb1_H001111"
        strSQL += ",tb1.H001112 as tb1_H001112"
        strSQL += ",tb1.H001113 as tb1_H001113"
        strSQL += ",tb1.H001114 as tb1_H001114"
        strSQL += ",tb1.H001115 as tb1_H001115"
        strSQL += ",tb1.H001116 as tb1_H001116"
        strSQL += ",tb1.H001117 as tb1_H001117"
        ' H001201 to H001217 go back as quoted text, each passed through ToSqlText.
        strSQL += ",tb1.H001201 as tb1_H001201"
        strSQL += ",tb1.H001202 as tb1_H001202"
        strSQL += ",tb1.H001203 as tb1_H001203"
        strSQL += ",tb1.H001204 as tb1_H001204"
        strSQL += ",tb1.H001205 as tb1_H001205"
        strSQL += ",tb1.H001206 as tb1_H001206"
        strSQL += ",tb1.H001207 as tb1_H001207"
        strSQL += ",tb1.H001208 as tb1_H001208"
        strSQL += ",tb1.H001209 as tb1_H001209"
        strSQL += ",tb1.H001210 as tb1_H001210"
        strSQL += ",tb1.H001211 as tb1_H001211"
        strSQL += ",tb1.H001212 as tb1_H001212"
        strSQL += ",tb1.H001213 as tb1_H001213"
        strSQL += ",tb1.H001214 as tb1_H001214"
        strSQL += ",tb1.H001215 as tb1_H001215"
        strSQL += ",tb1.H001216 as tb1_H001216"
        strSQL += ",tb1.H001217 as tb1_H001217"
        ' H001301 to H001317 are treated like H0012xx: read, quoted, doubled quotes, written
        ' unchanged.
        strSQL += ",tb1.H001301 as tb1_H001301"
        strSQL += ",tb1.H001302 as tb1_H001302"
        strSQL += ",tb1.H001303 as tb1_H001303"
        strSQL += ",tb1.H001304 as tb1_H001304"
        strSQL += ",tb1.H001305 as tb1_H001305"
        strSQL += ",tb1.H001306 as tb1_H001306"
        strSQL += ",tb1.H001307 as tb1_H001307"
        strSQL += ",tb1.H001308 as tb1_H001308"
        strSQL += ",tb1.H001309 as tb1_H001309"
        strSQL += ",tb1.H001310 as tb1_H001310"
        strSQL += ",tb1.H001311 as tb1_H001311"
        strSQL += ",tb1.H001312 as tb1_H001312"
        strSQL += ",tb1.H001313 as tb1_H001313"
        strSQL += ",tb1.H001314 as tb1_H001314"
        strSQL += ",tb1.H001315 as tb1_H001315"
        strSQL += ",tb1.H001316 as tb1_H001316"
        strSQL += ",tb1.H001317 as tb1_H001317"
        ' H001401 to H001417 are also copied back as quoted text and stay unchanged.
        strSQL += ",tb1.H001401 as tb1_H001401"
        strSQL += ",tb1.H001402 as tb1_H001402"
        strSQL += ",tb1.H001403 as tb1_H001403"
        strSQL += ",tb1.H001404 as tb1_H001404"
        strSQL += ",tb1.H001405 as tb1_H001405"
        strSQL += ",tb1.H001406 as tb1_H001406"
        strSQL += ",tb1.H001407 as tb1_H001407"
        strSQL += ",tb1.H001408 as tb1_H001408"
        strSQL += ",tb1.H001409 as tb1_H001409"
        strSQL += ",tb1.H001410 as tb1_H001410"
        strSQL += ",tb1.H001411 as tb1_H001411"
        strSQL += ",tb1.H001412 as tb1_H001412"
        strSQL += ",tb1.H001413 as tb1_H001413"
        strSQL += ",tb1.H001414 as tb1_H001414"
        strSQL += ",tb1.H001415 as tb1_H001415"
        strSQL += ",tb1.H001416 as tb1_H001416"
        strSQL += ",tb1.H001417 as tb1_H001417"
        ' Each H0015xx, H0017xx and H0018xx group holds items 01 to 17. Item n's use period
        ' H0015nn and quantity H0017nn together produce its depreciation H0018nn. The suffixes
        ' must therefore stay aligned across the three groups.
        strSQL += ",tb1.H001501 as tb1_H001501"
        strSQL += ",tb1.H001502 as tb1_H001502"
        strSQL += ",tb1.H001503 as tb1_H001503"
        strSQL += ",tb1.H001504 as tb1_H001504"
        strSQL += ",tb1.H001505 as tb1_H001505"
        strSQL += ",tb1.H001506 as tb1_H001506"
        strSQL += ",tb1.H001507 as tb1_H001507"
        strSQL += ",tb1.H001508 as tb1_H001508"
        strSQL += ",tb1.H001509 as tb1_H001509"
        strSQL += ",tb1.H001510 as tb1_H001510"
        strSQL += ",tb1.H001511 as tb1_H001511"
        strSQL += ",tb1.H001512 as tb1_H001512"
        strSQL += ",tb1.H001513 as tb1_H001513"
        strSQL += ",tb1.H001514 as tb1_H001514"
        strSQL += ",tb1.H001515 as tb1_H001515"
        strSQL += ",tb1.H001516 as tb1_H001516"
        strSQL += ",tb1.H001517 as tb1_H001517"
        ' H001601 to H001617 go back as quoted text through ToSqlText and end unchanged.
        strSQL += ",tb1.H001601 as tb1_H001601"
        strSQL += ",tb1.H001602 as tb1_H001602"
        strSQL += ",tb1.H001603 as tb1_H001603"
        strSQL += ",tb1.H001604 as tb1_H001604"
        strSQL += ",tb1.H001605 as tb1_H001605"
        strSQL += ",tb1.H001606 as tb1_H001606"
        strSQL += ",tb1.H001607 as tb1_H001607"
        strSQL += ",tb1.H001608 as tb1_H001608"
        strSQL += ",tb1.H001609 as tb1_H001609"
        strSQL += ",tb1.H001610 as tb1_H001610"
        strSQL += ",tb1.H001611 as tb1_H001611"
        strSQL += ",tb1.H001612 as tb1_H001612"
        strSQL += ",tb1.H001613 as tb1_H001613"
        strSQL += ",tb1.H001614 as tb1_H001614"
        strSQL += ",tb1.H001615 as tb1_H001615"
        strSQL += ",tb1.H001616 as tb1_H001616"
        strSQL += ",tb1.H001617 as tb1_H001617"
        ' The quantities H001701 to H001717 are the only read values this method rewrites, after
        ' rounding them.
        strSQL += ",tb1.H001701 as tb1_H001701"
        strSQL += ",tb1.H001702 as tb1_H001702"
        strSQL += ",tb1.H001703 as tb1_H001703"
        strSQL += ",tb1.H001704 as tb1_H001704"
        strSQL += ",tb1.H001705 as tb1_H001705"
        strSQL += ",tb1.H001706 as tb1_H001706"
        strSQL += ",tb1.H001707 as tb1_H001707"
        strSQL += ",tb1.H001708 as tb1_H001708"
        strSQL += ",tb1.H001709 as tb1_H001709"
        strSQL += ",tb1.H001710 as tb1_H001710"
        strSQL += ",tb1.H001711 as tb1_H001711"
        strSQL += ",tb1.H001712 as tb1_H001712"
        strSQL += ",tb1.H001713 as tb1_H001713"
        strSQL += ",tb1.H001714 as tb1_H001714"
        strSQL += ",tb1.H001715 as tb1_H001715"
        strSQL += ",tb1.H001716 as tb1_H001716"
        strSQL += ",tb1.H001717 as tb1_H001717"
        ' The old H0018xx values are selected, but no tb1_H0018xx alias is read in the loop. The
        ' UPDATE replaces each with a figure recomputed from H0015xx and H0017xx.
        strSQL += ",tb1.H001801 as tb1_H001801"
        strSQL += ",tb1.H001802 as tb1_H001802"
        strSQL += ",tb1.H001803 as tb1_H001803"
        strSQL += ",tb1.H001804 as tb1_H001804"
        strSQL += ",tb1.H001805 as tb1_H001805"
        strSQL += ",tb1.H001806 as tb1_H001806"
        strSQL += ",tb1.H001807 as tb1_H001807"
        strSQL += ",tb1.H001808 as tb1_H001808"
        strSQL += ",tb1.H001809 as tb1_H001809"
        strSQL += ",tb1.H001810 as tb1_H001810"
        strSQL += ",tb1.H001811 as tb1_H001811"
        strSQL += ",tb1.H001812 as tb1_H001812"
        strSQL += ",tb1.H001813 as tb1_H001813"
        strSQL += ",tb1.H001814 as tb1_H001814"
        strSQL += ",tb1.H001815 as tb1_H001815"
        strSQL += ",tb1.H001816 as tb1_H001816"
        strSQL += ",tb1.H001817 as tb1_H001817"
        ' H0188 is likewise never read back; the loop writes a fresh total. As the last select
        ' item, it is followed directly by " from", which supplies its own leading space.
        strSQL += ",tb1.H0188 as tb1_H0188"
        ' Every alias is tb1_ plus the column name. The loop reads by these aliases, so renaming
        ' one here breaks the matching dr lookup.
        strSQL += " from HENY06 as tb1"

        ' Category sets the scope. 0 keeps only the record whose HCD equals InsurerNumber. 1 keeps
        ' every HCD whose SEL in 保険者マスタ is 1 for the same TCD. Any other value matches nothing, so
        ' no row is updated and the method still returns True. The HCD range of 300 to 887 applies
        ' to both branches, so an InsurerNumber outside it also selects nothing. The subquery is
        ' compared as a single value, so 保険者マスタ may hold at most one row per TCD and HCD. When it
        ' holds none, the comparison is not true and that record is skipped. FiscalYear is
        ' inserted as quoted text with its quotes doubled; the three numbers are inserted bare.
        strSQL += "  where tb1.NENDO =  '" & ToSqlText(FiscalYear) & "'  and  tb1.TCD =  " & PrefectureNumber.ToString &
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & Category.ToString & " = 0)" &
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & Category.ToString & "= 1))" &
            "  and  tb1.HCD between 300 and 887 "

        ' Only the statements from here on are covered by the Catch and Finally below. Building
        ' strSQL above is not.
        Try
            ' It is reassigned to "UPDATE HENY06 SET " at the start of every pass, so no text from
            ' one record's statement carries into the next.
            Dim strUpdSQL As String

            ' The SELECT runs once, and dr is set before any row is touched. The Finally relies on
            ' this assignment to release the reader.
            dr = _database.ExecuteSql2(strSQL)

            ' With no rows the loop is skipped and the method still returns True.
            If dr.HasRows Then

                ' Read moves forward one record per pass and returns False after the last. HasRows
                ' being True guarantees at least one pass.
                While dr.Read

                    ' A NULL in any H0015xx column cannot convert to Decimal and throws, which
                    ' ends the loop. Rows updated before that keep their new values, because
                    ' nothing in this method undoes them.
                    Dim s寝具使用期間1 As Decimal = dr("tb1_H001501")
                    ' Each variable's numeric suffix equals the last two digits of its column, so
                    ' s寝具使用期間2 is H001502. The values are held as Decimal, so the product and the
                    ' division by 12 below use Decimal arithmetic.
                    Dim s寝具使用期間2 As Decimal = dr("tb1_H001502")
                    Dim s寝具使用期間3 As Decimal = dr("tb1_H001503")
                    Dim s寝具使用期間4 As Decimal = dr("tb1_H001504")
                    Dim s寝具使用期間5 As Decimal = dr("tb1_H001505")
                    Dim s寝具使用期間6 As Decimal = dr("tb1_H001506")
                    Dim s寝具使用期間7 As Decimal = dr("tb1_H001507")
                    Dim s寝具使用期間8 As Decimal = dr("tb1_H001508")
                    Dim s寝具使用期間9 As Decimal = dr("tb1_H001509")
                    Dim s寝具使用期間10 As Decimal = dr("tb1_H001510")
                    Dim s寝具使用期間11 As Decimal = dr("tb1_H001511")
                    Dim s寝具使用期間12 As Decimal = dr("tb1_H001512")
                    Dim s寝具使用期間13 As Decimal = dr("tb1_H001513")
                    Dim s寝具使用期間14 As Decimal = dr("tb1_H001514")
                    Dim s寝具使用期間15 As Decimal = dr("tb1_H001515")
                    Dim s寝具使用期間16 As Decimal = dr("tb1_H001516")
                    ' All seventeen periods are read before any quantity. A conversion failure on
                    ' any of them stops the record before its UPDATE is built.
                    Dim s寝具使用期間17 As Decimal = dr("tb1_H001517")
                    ' Quantities are rounded once here, before any use, and a NULL makes CDec
                    ' throw just as at the H0015xx reads.
                    Dim s寝具数量1 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001701")), 1, enmRoundType.ROUND_OFF)
                    ' Each quantity goes through _commonHelper.Round with the arguments 1 and
                    ' ROUND_OFF, while depreciation below uses 2. Changing that helper changes
                    ' every stored H0017xx and H0018xx.
                    Dim s寝具数量2 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001702")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量3 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001703")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量4 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001704")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量5 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001705")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量6 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001706")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量7 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001707")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量8 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001708")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量9 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001709")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量10 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001710")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量11 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001711")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量12 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001712")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量13 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001713")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量14 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001714")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量15 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001715")), 1, enmRoundType.ROUND_OFF)
                    Dim s寝具数量16 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001716")), 1, enmRoundType.ROUND_OFF)
                    ' From here on the rounded s寝具数量 values are the only source for both H0017xx
                    ' and H0018xx. The raw reader value is not used again.
                    Dim s寝具数量17 As Decimal = _commonHelper.Round(CDec(dr("tb1_H001717")), 1, enmRoundType.ROUND_OFF)

                    ' Depreciation uses the quantity already rounded above, so the stored H0018xx
                    ' agrees with the stored H0017xx rather than with the raw value read. Example:
                    ' H0015xx of 18 and a quantity of 4 give 18 × 4 / 12 = 6.
                    Dim s寝具減価償却1 As Decimal = _commonHelper.Round((s寝具使用期間1 * s寝具数量1) / 12, 2, enmRoundType.ROUND_OFF)
                    ' Item n uses only its own period and quantity; items never mix. The divisor
                    ' is the constant 12, never zero. Example: a period of 6 and a quantity of 3
                    ' give 18 / 12 = 1.5.
                    Dim s寝具減価償却2 As Decimal = _commonHelper.Round((s寝具使用期間2 * s寝具数量2) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却3 As Decimal = _commonHelper.Round((s寝具使用期間3 * s寝具数量3) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却4 As Decimal = _commonHelper.Round((s寝具使用期間4 * s寝具数量4) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却5 As Decimal = _commonHelper.Round((s寝具使用期間5 * s寝具数量5) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却6 As Decimal = _commonHelper.Round((s寝具使用期間6 * s寝具数量6) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却7 As Decimal = _commonHelper.Round((s寝具使用期間7 * s寝具数量7) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却8 As Decimal = _commonHelper.Round((s寝具使用期間8 * s寝具数量8) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却9 As Decimal = _commonHelper.Round((s寝具使用期間9 * s寝具数量9) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却10 As Decimal = _commonHelper.Round((s寝具使用期間10 * s寝具数量10) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却11 As Decimal = _commonHelper.Round((s寝具使用期間11 * s寝具数量11) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却12 As Decimal = _commonHelper.Round((s寝具使用期間12 * s寝具数量12) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却13 As Decimal = _commonHelper.Round((s寝具使用期間13 * s寝具数量13) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却14 As Decimal = _commonHelper.Round((s寝具使用期間14 * s寝具数量14) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却15 As Decimal = _commonHelper.Round((s寝具使用期間15 * s寝具数量15) / 12, 2, enmRoundType.ROUND_OFF)
                    Dim s寝具減価償却16 As Decimal = _commonHelper.Round((s寝具使用期間16 * s寝具数量16) / 12, 2, enmRoundType.ROUND_OFF)
                    ' All seventeen per-item values must exist before the UPDATE, because H0188
                    ' adds them together.
                    Dim s寝具減価償却17 As Decimal = _commonHelper.Round((s寝具使用期間17 * s寝具数量17) / 12, 2, enmRoundType.ROUND_OFF)

                    ' The SET list mirrors the select list column for column, including NENDO,
                    ' TCD, HCD and CHKKEY, so the row keeps all its other values. A column named
                    ' here must also be selected above, or the dr lookup for its alias throws.
                    ' Only H0017xx, H0018xx and H0188 can differ from what was read.
                    strUpdSQL = "UPDATE HENY06 SET "
                    ' The statement is built in the same column order as the select list. Text
                    ' columns are wrapped in single quotes, and number columns are appended as
                    ' their default text.
                    strUpdSQL += " NENDO =  '" & ToSqlText(dr("tb1_NENDO")) & "'"
                    ' TCD, HCD and DIV are appended bare from the reader, so the values written
                    ' are the ones the record already holds.
                    strUpdSQL += ",TCD =  " & dr("tb1_TCD")
                    strUpdSQL += ",HCD =  " & dr("tb1_HCD")
                    strUpdSQL += ",DIV =  " & dr("tb1_DIV")
                    ' CHKKEY gets the same quoting as NENDO.
                    strUpdSQL += ",CHKKEY =  '" & ToSqlText(dr("tb1_CHKKEY")) & "'"
                    ' This is the first of the seventeen H0011xx assignments. Each sends back the
                    ' value just read, so these columns end unchanged.
                    strUpdSQL += ",H001101 =  " & dr("tb1_H001101")
                    strUpdSQL += ",H001102 =  " & dr("tb1_H001102")
                    strUpdSQL += ",H001103 =  " & dr("tb1_H001103")
                    strUpdSQL += ",H001104 =  " & dr("tb1_H001104")
                    strUpdSQL += ",H001105 =  " & dr("tb1_H001105")
                    strUpdSQL += ",H001106 =  " & dr("tb1_H001106")
                    strUpdSQL += ",H001107 =  " & dr("tb1_H001107")
                    strUpdSQL += ",H001108 =  " & dr("tb1_H001108")
                    strUpdSQL += ",H001109 =  " & dr("tb1_H001109")
                    strUpdSQL += ",H001110 =  " & dr("tb1_H001110")
                    strUpdSQL += ",H001111 =  " & dr("tb1_H001111")
                    strUpdSQL += ",H001112 =  " & dr("tb1_H001112")
                    strUpdSQL += ",H001113 =  " & dr("tb1_H001113")
                    strUpdSQL += ",H001114 =  " & dr("tb1_H001114")
                    strUpdSQL += ",H001115 =  " & dr("tb1_H001115")
                    strUpdSQL += ",H001116 =  " & dr("tb1_H001116")
                    strUpdSQL += ",H001117 =  " & dr("tb1_H001117")
                    ' Text columns are quoted and pass through ToSqlText, while the H0011xx
                    ' columns above are inserted as read, without quotes.
                    strUpdSQL += ",H001201 =  '" & ToSqlText(dr("tb1_H001201")) & "'"
                    ' The H0012xx block continues to H001217, each value quoted and written back
                    ' as read.
                    strUpdSQL += ",H001202 =  '" & ToSqlText(dr("tb1_H001202")) & "'"
                    strUpdSQL += ",H001203 =  '" & ToSqlText(dr("tb1_H001203")) & "'"
                    strUpdSQL += ",H001204 =  '" & ToSqlText(dr("tb1_H001204")) & "'"
                    strUpdSQL += ",H001205 =  '" & ToSqlText(dr("tb1_H001205")) & "'"
                    strUpdSQL += ",H001206 =  '" & ToSqlText(dr("tb1_H001206")) & "'"
                    strUpdSQL += ",H001207 =  '" & ToSqlText(dr("tb1_H001207")) & "'"
                    strUpdSQL += ",H001208 =  '" & ToSqlText(dr("tb1_H001208")) & "'"
                    strUpdSQL += ",H001209 =  '" & ToSqlText(dr("tb1_H001209")) & "'"
                    strUpdSQL += ",H001210 =  '" & ToSqlText(dr("tb1_H001210")) & "'"
                    strUpdSQL += ",H001211 =  '" & ToSqlText(dr("tb1_H001211")) & "'"
                    strUpdSQL += ",H001212 =  '" & ToSqlText(dr("tb1_H001212")) & "'"
                    strUpdSQL += ",H001213 =  '" & ToSqlText(dr("tb1_H001213")) & "'"
                    strUpdSQL += ",H001214 =  '" & ToSqlText(dr("tb1_H001214")) & "'"
                    strUpdSQL += ",H001215 =  '" & ToSqlText(dr("tb1_H001215")) & "'"
                    strUpdSQL += ",H001216 =  '" & ToSqlText(dr("tb1_H001216")) & "'"
                    strUpdSQL += ",H001217 =  '" & ToSqlText(dr("tb1_H001217")) & "'"
                    ' H001301 to H001317 follow the same quoted pattern. Their values end
                    ' unchanged.
                    strUpdSQL += ",H001301 =  '" & ToSqlText(dr("tb1_H001301")) & "'"
                    strUpdSQL += ",H001302 =  '" & ToSqlText(dr("tb1_H001302")) & "'"
                    strUpdSQL += ",H001303 =  '" & ToSqlText(dr("tb1_H001303")) & "'"
                    strUpdSQL += ",H001304 =  '" & ToSqlText(dr("tb1_H001304")) & "'"
                    strUpdSQL += ",H001305 =  '" & ToSqlText(dr("tb1_H001305")) & "'"
                    strUpdSQL += ",H001306 =  '" & ToSqlText(dr("tb1_H001306")) & "'"
                    strUpdSQL += ",H001307 =  '" & ToSqlText(dr("tb1_H001307")) & "'"
                    strUpdSQL += ",H001308 =  '" & ToSqlText(dr("tb1_H001308")) & "'"
                    strUpdSQL += ",H001309 =  '" & ToSqlText(dr("tb1_H001309")) & "'"
                    strUpdSQL += ",H001310 =  '" & ToSqlText(dr("tb1_H001310")) & "'"
                    strUpdSQL += ",H001311 =  '" & ToSqlText(dr("tb1_H001311")) & "'"
                    strUpdSQL += ",H001312 =  '" & ToSqlText(dr("tb1_H001312")) & "'"
                    strUpdSQL += ",H001313 =  '" & ToSqlText(dr("tb1_H001313")) & "'"
                    strUpdSQL += ",H001314 =  '" & ToSqlText(dr("tb1_H001314")) & "'"
                    strUpdSQL += ",H001315 =  '" & ToSqlText(dr("tb1_H001315")) & "'"
                    strUpdSQL += ",H001316 =  '" & ToSqlText(dr("tb1_H001316")) & "'"
                    strUpdSQL += ",H001317 =  '" & ToSqlText(dr("tb1_H001317")) & "'"
                    ' H001401 to H001417 are quoted the same way and also end unchanged.
                    strUpdSQL += ",H001401 =  '" & ToSqlText(dr("tb1_H001401")) & "'"
                    strUpdSQL += ",H001402 =  '" & ToSqlText(dr("tb1_H001402")) & "'"
                    strUpdSQL += ",H001403 =  '" & ToSqlText(dr("tb1_H001403")) & "'"
                    strUpdSQL += ",H001404 =  '" & ToSqlText(dr("tb1_H001404")) & "'"
                    strUpdSQL += ",H001405 =  '" & ToSqlText(dr("tb1_H001405")) & "'"
                    strUpdSQL += ",H001406 =  '" & ToSqlText(dr("tb1_H001406")) & "'"
                    strUpdSQL += ",H001407 =  '" & ToSqlText(dr("tb1_H001407")) & "'"
                    strUpdSQL += ",H001408 =  '" & ToSqlText(dr("tb1_H001408")) & "'"
                    strUpdSQL += ",H001409 =  '" & ToSqlText(dr("tb1_H001409")) & "'"
                    strUpdSQL += ",H001410 =  '" & ToSqlText(dr("tb1_H001410")) & "'"
                    strUpdSQL += ",H001411 =  '" & ToSqlText(dr("tb1_H001411")) & "'"
                    strUpdSQL += ",H001412 =  '" & ToSqlText(dr("tb1_H001412")) & "'"
                    strUpdSQL += ",H001413 =  '" & ToSqlText(dr("tb1_H001413")) & "'"
                    strUpdSQL += ",H001414 =  '" & ToSqlText(dr("tb1_H001414")) & "'"
                    strUpdSQL += ",H001415 =  '" & ToSqlText(dr("tb1_H001415")) & "'"
                    strUpdSQL += ",H001416 =  '" & ToSqlText(dr("tb1_H001416")) & "'"
                    strUpdSQL += ",H001417 =  '" & ToSqlText(dr("tb1_H001417")) & "'"
                    ' The H0015xx values go back exactly as read; this method never changes them.
                    strUpdSQL += ",H001501 =  " & s寝具使用期間1
                    strUpdSQL += ",H001502 =  " & s寝具使用期間2
                    strUpdSQL += ",H001503 =  " & s寝具使用期間3
                    strUpdSQL += ",H001504 =  " & s寝具使用期間4
                    strUpdSQL += ",H001505 =  " & s寝具使用期間5
                    strUpdSQL += ",H001506 =  " & s寝具使用期間6
                    strUpdSQL += ",H001507 =  " & s寝具使用期間7
                    strUpdSQL += ",H001508 =  " & s寝具使用期間8
                    strUpdSQL += ",H001509 =  " & s寝具使用期間9
                    strUpdSQL += ",H001510 =  " & s寝具使用期間10
                    strUpdSQL += ",H001511 =  " & s寝具使用期間11
                    strUpdSQL += ",H001512 =  " & s寝具使用期間12
                    strUpdSQL += ",H001513 =  " & s寝具使用期間13
                    strUpdSQL += ",H001514 =  " & s寝具使用期間14
                    strUpdSQL += ",H001515 =  " & s寝具使用期間15
                    strUpdSQL += ",H001516 =  " & s寝具使用期間16
                    strUpdSQL += ",H001517 =  " & s寝具使用期間17
                    ' H001601 to H001617 are read straight from the reader here, because the loop
                    ' keeps no variables for them. They are quoted and written back unchanged.
                    strUpdSQL += ",H001601 =  '" & ToSqlText(dr("tb1_H001601")) & "'"
                    strUpdSQL += ",H001602 =  '" & ToSqlText(dr("tb1_H001602")) & "'"
                    strUpdSQL += ",H001603 =  '" & ToSqlText(dr("tb1_H001603")) & "'"
                    strUpdSQL += ",H001604 =  '" & ToSqlText(dr("tb1_H001604")) & "'"
                    strUpdSQL += ",H001605 =  '" & ToSqlText(dr("tb1_H001605")) & "'"
                    strUpdSQL += ",H001606 =  '" & ToSqlText(dr("tb1_H001606")) & "'"
                    strUpdSQL += ",H001607 =  '" & ToSqlText(dr("tb1_H001607")) & "'"
                    strUpdSQL += ",H001608 =  '" & ToSqlText(dr("tb1_H001608")) & "'"
                    strUpdSQL += ",H001609 =  '" & ToSqlText(dr("tb1_H001609")) & "'"
                    strUpdSQL += ",H001610 =  '" & ToSqlText(dr("tb1_H001610")) & "'"
                    strUpdSQL += ",H001611 =  '" & ToSqlText(dr("tb1_H001611")) & "'"
                    strUpdSQL += ",H001612 =  '" & ToSqlText(dr("tb1_H001612")) & "'"
                    strUpdSQL += ",H001613 =  '" & ToSqlText(dr("tb1_H001613")) & "'"
                    strUpdSQL += ",H001614 =  '" & ToSqlText(dr("tb1_H001614")) & "'"
                    strUpdSQL += ",H001615 =  '" & ToSqlText(dr("tb1_H001615")) & "'"
                    strUpdSQL += ",H001616 =  '" & ToSqlText(dr("tb1_H001616")) & "'"
                    strUpdSQL += ",H001617 =  '" & ToSqlText(dr("tb1_H001617")) & "'"
                    ' This writes the quantity rounded when it was read.
                    strUpdSQL += ",H001701 =  " & _commonHelper.Round(s寝具数量1, 1, enmRoundType.ROUND_OFF)
                    ' Item 2 onwards repeats the same call. Each H0017nn takes s寝具数量n with the
                    ' same arguments used when it was read.
                    strUpdSQL += ",H001702 =  " & _commonHelper.Round(s寝具数量2, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001703 =  " & _commonHelper.Round(s寝具数量3, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001704 =  " & _commonHelper.Round(s寝具数量4, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001705 =  " & _commonHelper.Round(s寝具数量5, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001706 =  " & _commonHelper.Round(s寝具数量6, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001707 =  " & _commonHelper.Round(s寝具数量7, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001708 =  " & _commonHelper.Round(s寝具数量8, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001709 =  " & _commonHelper.Round(s寝具数量9, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001710 =  " & _commonHelper.Round(s寝具数量10, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001711 =  " & _commonHelper.Round(s寝具数量11, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001712 =  " & _commonHelper.Round(s寝具数量12, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001713 =  " & _commonHelper.Round(s寝具数量13, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001714 =  " & _commonHelper.Round(s寝具数量14, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001715 =  " & _commonHelper.Round(s寝具数量15, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001716 =  " & _commonHelper.Round(s寝具数量16, 1, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001717 =  " & _commonHelper.Round(s寝具数量17, 1, enmRoundType.ROUND_OFF)
                    ' Each H0018nn gets s寝具減価償却n passed again through Round with 2 and ROUND_OFF,
                    ' the same arguments used when it was computed.
                    strUpdSQL += ",H001801 =  " & _commonHelper.Round(s寝具減価償却1, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001802 =  " & _commonHelper.Round(s寝具減価償却2, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001803 =  " & _commonHelper.Round(s寝具減価償却3, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001804 =  " & _commonHelper.Round(s寝具減価償却4, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001805 =  " & _commonHelper.Round(s寝具減価償却5, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001806 =  " & _commonHelper.Round(s寝具減価償却6, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001807 =  " & _commonHelper.Round(s寝具減価償却7, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001808 =  " & _commonHelper.Round(s寝具減価償却8, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001809 =  " & _commonHelper.Round(s寝具減価償却9, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001810 =  " & _commonHelper.Round(s寝具減価償却10, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001811 =  " & _commonHelper.Round(s寝具減価償却11, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001812 =  " & _commonHelper.Round(s寝具減価償却12, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001813 =  " & _commonHelper.Round(s寝具減価償却13, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001814 =  " & _commonHelper.Round(s寝具減価償却14, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001815 =  " & _commonHelper.Round(s寝具減価償却15, 2, enmRoundType.ROUND_OFF)
                    strUpdSQL += ",H001816 =  " & _commonHelper.Round(s寝具減価償却16, 2, enmRoundType.ROUND_OFF)
                    ' H001817 is the last per-item column; the total follows on the next line.
                    strUpdSQL += ",H001817 =  " & _commonHelper.Round(s寝具減価償却17, 2, enmRoundType.ROUND_OFF)
                    ' The total adds the seventeen per-item results after their rounding, not the
                    ' unrounded products, so H0188 matches the sum of H001801 to H001817 as
                    ' written. Example: items of 6 and 1.5, with the rest 0, give 7.5.
                    strUpdSQL += ",H0188 =  " & _commonHelper.Round(s寝具減価償却1 + s寝具減価償却2 + s寝具減価償却3 + s寝具減価償却4 + s寝具減価償却5 + s寝具減価償却6 + s寝具減価償却7 + s寝具減価償却8 + s寝具減価償却9 + s寝具減価償却10 + s寝具減価償却11 + s寝具減価償却12 + s寝具減価償却13 + s寝具減価償却14 + s寝具減価償却15 + s寝具減価償却16 + s寝具減価償却17, 2, enmRoundType.ROUND_OFF)

                    ' PKSEQ picks out exactly the record just read, so each pass updates one row.
                    strUpdSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each record gets its own UPDATE, issued while the reader is still open on
                    ' the result set.
                    _database.ExecuteSql(strUpdSQL)

                End While

            End If

            ' This is also reached when no record matched, so True means no statement failed, not
            ' that a row changed.
            rtn = True

        Catch ex As Exception

            ' Any failure, in the read or in any UPDATE, is rethrown with "H05更 " prefixed to the
            ' message and the original kept as the inner exception. Callers therefore see an
            ' exception, never False.
            Throw New Exception("H05更 " & ex.Message, ex)
        Finally
            ' The reader is released on success and on failure. dr stays Nothing if ExecuteSql2
            ' itself threw.
            If dr IsNot Nothing Then
                ' Disposing the reader happens only after every UPDATE in the loop has been
                ' issued, because the reader stays open for the whole loop.
                dr.Dispose()
            End If

        End Try

        ' When this line runs, the Finally has already disposed the reader. The value is the rtn
        ' set after the loop.
        Return rtn
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value stays inside one SQL string literal; it's becomes
    ''' it''s. Convert.ToString turns DBNull into an empty string, so a NULL text column is written
    ''' back as ''.
    ''' </summary>
    Private Shared Function ToSqlText(value As Object) As String
        ' Convert.ToString turns a non-string reader value, such as a number, into its default
        ' text before the quotes are doubled. A value with no quotes passes through unchanged, so
        ' abc stays abc.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

#End Region

End Class
