' Recalculates derived amounts for one month, prefecture and insurer across the five linked tables
' GETUC0, GETUC02, GETUC03, GETUC04 and GETUC05, and writes them back. One select joins the five
' tables on TUKI, TCD and HCD and filters by the class members YearMonth, PrefectureCode and
' InsurerNumber. For each joined row, the loop reads source columns as Decimal and computes
' differences of the form a − b − c plus column totals. It then sends five UPDATE statements, one
' per table, each keyed by that table's own PKSEQ from the same row. Some target columns are
' always written as a literal 0.
Imports System.Data.Odbc
Partial Public Class ClsKousin月年
    ''' <summary>
    ''' Returns True once every joined row has been rewritten, or when no row matches. Any failure,
    ''' in the select, a conversion or an update, is rethrown as an exception instead of returning
    ''' False, so a caller that gets a return value always gets True.
    ''' </summary>
    Public Function GC0更41(ByVal g保険者選択 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained
        ' before it disposes it.
        Dim dr As OdbcDataReader = Nothing
        ' Becomes True only after the loop finishes without an exception, so it is the method's
        ' success result.
        Dim flag = False
        ' Every selected column is aliased as tbN_column so that same-named columns from different
        ' tables, such as PKSEQ, stay distinct in the reader; the loop looks values up by these
        ' aliases, so renaming an alias here breaks the matching dr(...) lookup.
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb2.PKSEQ as tb2_PKSEQ"
        sql &= ",tb3.PKSEQ as tb3_PKSEQ"
        sql &= ",tb4.PKSEQ as tb4_PKSEQ"
        sql &= ",tb5.PKSEQ as tb5_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.G0C093 as tb1_G0C093"
        sql &= ",tb1.G0C001 as tb1_G0C001"
        sql &= ",tb1.G0C002 as tb1_G0C002"
        sql &= ",tb1.G0C003 as tb1_G0C003"
        sql &= ",tb1.G0C004 as tb1_G0C004"
        sql &= ",tb1.G0C140 as tb1_G0C140"
        sql &= ",tb1.G0C005 as tb1_G0C005"
        sql &= ",tb1.G0C006 as tb1_G0C006"
        sql &= ",tb1.G0C181 as tb1_G0C181"
        sql &= ",tb1.G0C182 as tb1_G0C182"
        sql &= ",tb1.G0C183 as tb1_G0C183"
        sql &= ",tb1.G0C184 as tb1_G0C184"
        sql &= ",tb1.G0C185 as tb1_G0C185"
        sql &= ",tb1.G0C186 as tb1_G0C186"
        sql &= ",tb1.G0C094 as tb1_G0C094"
        sql &= ",tb1.G0C095 as tb1_G0C095"
        sql &= ",tb1.G0C096 as tb1_G0C096"
        sql &= ",tb1.G0C097 as tb1_G0C097"
        sql &= ",tb1.G0C098 as tb1_G0C098"
        sql &= ",tb1.G0C007 as tb1_G0C007"
        sql &= ",tb1.G0C008 as tb1_G0C008"
        sql &= ",tb1.G0C009 as tb1_G0C009"
        sql &= ",tb1.G0C010 as tb1_G0C010"
        sql &= ",tb1.G0C141 as tb1_G0C141"
        sql &= ",tb1.G0C011 as tb1_G0C011"
        sql &= ",tb1.G0C012 as tb1_G0C012"
        sql &= ",tb1.G0C013 as tb1_G0C013"
        sql &= ",tb1.G0C014 as tb1_G0C014"
        sql &= ",tb1.G0C015 as tb1_G0C015"
        sql &= ",tb1.G0C016 as tb1_G0C016"
        sql &= ",tb1.G0C017 as tb1_G0C017"
        sql &= ",tb1.G0C018 as tb1_G0C018"
        sql &= ",tb1.G0C019 as tb1_G0C019"
        sql &= ",tb1.G0C020 as tb1_G0C020"
        sql &= ",tb1.G0C021 as tb1_G0C021"
        sql &= ",tb1.G0C022 as tb1_G0C022"
        sql &= ",tb1.G0C142 as tb1_G0C142"
        sql &= ",tb1.G0C023 as tb1_G0C023"
        sql &= ",tb1.G0C024 as tb1_G0C024"
        sql &= ",tb1.G0C144 as tb1_G0C144"
        sql &= ",tb1.G0C145 as tb1_G0C145"
        sql &= ",tb1.G0C146 as tb1_G0C146"
        sql &= ",tb1.G0C147 as tb1_G0C147"
        sql &= ",tb1.G0C148 as tb1_G0C148"
        sql &= ",tb1.G0C149 as tb1_G0C149"
        sql &= ",tb1.G0C150 as tb1_G0C150"
        sql &= ",tb1.G0C099 as tb1_G0C099"
        sql &= ",tb1.G0C100 as tb1_G0C100"
        sql &= ",tb1.G0C101 as tb1_G0C101"
        sql &= ",tb1.G0C102 as tb1_G0C102"
        sql &= ",tb1.G0C103 as tb1_G0C103"
        sql &= ",tb1.G0C104 as tb1_G0C104"
        sql &= ",tb1.G0C025 as tb1_G0C025"
        sql &= ",tb1.G0C026 as tb1_G0C026"
        sql &= ",tb1.G0C027 as tb1_G0C027"
        sql &= ",tb1.G0C028 as tb1_G0C028"
        sql &= ",tb1.G0C143 as tb1_G0C143"
        sql &= ",tb1.G0C029 as tb1_G0C029"
        sql &= ",tb1.G0C030 as tb1_G0C030"
        sql &= ",tb2.G0C180 as tb2_G0C180"
        sql &= ",tb2.G0C187 as tb2_G0C187"
        sql &= ",tb2.G0C188 as tb2_G0C188"
        sql &= ",tb2.G0C189 as tb2_G0C189"
        sql &= ",tb2.G0C190 as tb2_G0C190"
        sql &= ",tb2.G0C191 as tb2_G0C191"
        sql &= ",tb2.G0C192 as tb2_G0C192"
        sql &= ",tb2.G0C193 as tb2_G0C193"
        sql &= ",tb2.G0C194 as tb2_G0C194"
        sql &= ",tb2.G0C195 as tb2_G0C195"
        sql &= ",tb2.G0C196 as tb2_G0C196"
        sql &= ",tb2.G0C197 as tb2_G0C197"
        sql &= ",tb2.G0C198 as tb2_G0C198"
        sql &= ",tb2.G0C199 as tb2_G0C199"
        sql &= ",tb2.G0C200 as tb2_G0C200"
        sql &= ",tb2.G0C201 as tb2_G0C201"
        sql &= ",tb2.G0C202 as tb2_G0C202"
        sql &= ",tb2.G0C203 as tb2_G0C203"
        sql &= ",tb2.G0C204 as tb2_G0C204"
        sql &= ",tb2.G0C205 as tb2_G0C205"
        sql &= ",tb2.G0C206 as tb2_G0C206"
        sql &= ",tb2.G0C207 as tb2_G0C207"
        sql &= ",tb2.G0C208 as tb2_G0C208"
        sql &= ",tb2.G0C209 as tb2_G0C209"
        sql &= ",tb2.G0C210 as tb2_G0C210"
        sql &= ",tb2.G0C211 as tb2_G0C211"
        sql &= ",tb2.G0C212 as tb2_G0C212"
        sql &= ",tb2.G0C213 as tb2_G0C213"
        sql &= ",tb2.G0C214 as tb2_G0C214"
        sql &= ",tb2.G0C215 as tb2_G0C215"
        sql &= ",tb2.G0C216 as tb2_G0C216"
        sql &= ",tb2.G0C217 as tb2_G0C217"
        sql &= ",tb2.G0C218 as tb2_G0C218"
        sql &= ",tb2.G0C219 as tb2_G0C219"
        sql &= ",tb2.G0C220 as tb2_G0C220"
        sql &= ",tb2.G0C221 as tb2_G0C221"
        sql &= ",tb2.G0C222 as tb2_G0C222"
        sql &= ",tb2.G0C223 as tb2_G0C223"
        sql &= ",tb2.G0C224 as tb2_G0C224"
        sql &= ",tb2.G0C225 as tb2_G0C225"
        sql &= ",tb2.G0C226 as tb2_G0C226"
        sql &= ",tb2.G0C227 as tb2_G0C227"
        sql &= ",tb2.G0C228 as tb2_G0C228"
        sql &= ",tb2.G0C229 as tb2_G0C229"
        sql &= ",tb2.G0C230 as tb2_G0C230"
        sql &= ",tb2.G0C231 as tb2_G0C231"
        sql &= ",tb2.G0C232 as tb2_G0C232"
        sql &= ",tb2.G0C233 as tb2_G0C233"
        sql &= ",tb2.G0C234 as tb2_G0C234"
        sql &= ",tb2.G0C235 as tb2_G0C235"
        sql &= ",tb2.G0C236 as tb2_G0C236"
        sql &= ",tb2.G0C237 as tb2_G0C237"
        sql &= ",tb2.G0C238 as tb2_G0C238"
        sql &= ",tb2.G0C239 as tb2_G0C239"
        sql &= ",tb3.G0C240 as tb3_G0C240"
        sql &= ",tb3.G0C241 as tb3_G0C241"
        sql &= ",tb3.G0C242 as tb3_G0C242"
        sql &= ",tb3.G0C243 as tb3_G0C243"
        sql &= ",tb3.G0C244 as tb3_G0C244"
        sql &= ",tb3.G0C245 as tb3_G0C245"
        sql &= ",tb3.G0C246 as tb3_G0C246"
        sql &= ",tb3.G0C247 as tb3_G0C247"
        sql &= ",tb3.G0C248 as tb3_G0C248"
        sql &= ",tb3.G0C249 as tb3_G0C249"
        sql &= ",tb3.G0C250 as tb3_G0C250"
        sql &= ",tb3.G0C251 as tb3_G0C251"
        sql &= ",tb3.G0C252 as tb3_G0C252"
        sql &= ",tb3.G0C253 as tb3_G0C253"
        sql &= ",tb3.G0C254 as tb3_G0C254"
        sql &= ",tb3.G0C255 as tb3_G0C255"
        sql &= ",tb3.G0C256 as tb3_G0C256"
        sql &= ",tb3.G0C257 as tb3_G0C257"
        sql &= ",tb3.G0C258 as tb3_G0C258"
        sql &= ",tb3.G0C259 as tb3_G0C259"
        sql &= ",tb3.G0C260 as tb3_G0C260"
        sql &= ",tb3.G0C261 as tb3_G0C261"
        sql &= ",tb3.G0C262 as tb3_G0C262"
        sql &= ",tb3.G0C263 as tb3_G0C263"
        sql &= ",tb3.G0C264 as tb3_G0C264"
        sql &= ",tb3.G0C265 as tb3_G0C265"
        sql &= ",tb3.G0C266 as tb3_G0C266"
        sql &= ",tb3.G0C267 as tb3_G0C267"
        sql &= ",tb3.G0C268 as tb3_G0C268"
        sql &= ",tb3.G0C269 as tb3_G0C269"
        sql &= ",tb3.G0C270 as tb3_G0C270"
        sql &= ",tb3.G0C271 as tb3_G0C271"
        sql &= ",tb3.G0C272 as tb3_G0C272"
        sql &= ",tb3.G0C273 as tb3_G0C273"
        sql &= ",tb3.G0C274 as tb3_G0C274"
        sql &= ",tb3.G0C275 as tb3_G0C275"
        sql &= ",tb3.G0C276 as tb3_G0C276"
        sql &= ",tb3.G0C277 as tb3_G0C277"
        sql &= ",tb3.G0C278 as tb3_G0C278"
        sql &= ",tb3.G0C279 as tb3_G0C279"
        sql &= ",tb3.G0C280 as tb3_G0C280"
        sql &= ",tb3.G0C281 as tb3_G0C281"
        sql &= ",tb3.G0C282 as tb3_G0C282"
        sql &= ",tb3.G0C283 as tb3_G0C283"
        sql &= ",tb3.G0C284 as tb3_G0C284"
        sql &= ",tb3.G0C285 as tb3_G0C285"
        sql &= ",tb3.G0C286 as tb3_G0C286"
        sql &= ",tb3.G0C287 as tb3_G0C287"
        sql &= ",tb3.G0C288 as tb3_G0C288"
        sql &= ",tb3.G0C289 as tb3_G0C289"
        sql &= ",tb3.G0C290 as tb3_G0C290"
        sql &= ",tb3.G0C291 as tb3_G0C291"
        sql &= ",tb3.G0C292 as tb3_G0C292"
        sql &= ",tb3.G0C293 as tb3_G0C293"
        sql &= ",tb4.G0C294 as tb4_G0C294"
        sql &= ",tb4.G0C295 as tb4_G0C295"
        sql &= ",tb4.G0C296 as tb4_G0C296"
        sql &= ",tb4.G0C297 as tb4_G0C297"
        sql &= ",tb4.G0C298 as tb4_G0C298"
        sql &= ",tb4.G0C299 as tb4_G0C299"
        sql &= ",tb4.G0C300 as tb4_G0C300"
        sql &= ",tb4.G0C301 as tb4_G0C301"
        sql &= ",tb4.G0C302 as tb4_G0C302"
        sql &= ",tb4.G0C303 as tb4_G0C303"
        sql &= ",tb4.G0C304 as tb4_G0C304"
        sql &= ",tb4.G0C305 as tb4_G0C305"
        sql &= ",tb4.G0C306 as tb4_G0C306"
        sql &= ",tb4.G0C307 as tb4_G0C307"
        sql &= ",tb4.G0C308 as tb4_G0C308"
        sql &= ",tb4.G0C309 as tb4_G0C309"
        sql &= ",tb4.G0C310 as tb4_G0C310"
        sql &= ",tb4.G0C311 as tb4_G0C311"
        sql &= ",tb4.G0C312 as tb4_G0C312"
        sql &= ",tb4.G0C313 as tb4_G0C313"
        sql &= ",tb4.G0C314 as tb4_G0C314"
        sql &= ",tb4.G0C315 as tb4_G0C315"
        sql &= ",tb4.G0C316 as tb4_G0C316"
        sql &= ",tb4.G0C317 as tb4_G0C317"
        sql &= ",tb4.G0C318 as tb4_G0C318"
        sql &= ",tb4.G0C319 as tb4_G0C319"
        sql &= ",tb4.G0C320 as tb4_G0C320"
        sql &= ",tb4.G0C321 as tb4_G0C321"
        sql &= ",tb4.G0C322 as tb4_G0C322"
        sql &= ",tb4.G0C323 as tb4_G0C323"
        sql &= ",tb4.G0C324 as tb4_G0C324"
        sql &= ",tb4.G0C325 as tb4_G0C325"
        sql &= ",tb4.G0C326 as tb4_G0C326"
        sql &= ",tb4.G0C327 as tb4_G0C327"
        sql &= ",tb4.G0C328 as tb4_G0C328"
        sql &= ",tb4.G0C329 as tb4_G0C329"
        sql &= ",tb4.G0C330 as tb4_G0C330"
        sql &= ",tb4.G0C331 as tb4_G0C331"
        sql &= ",tb4.G0C332 as tb4_G0C332"
        sql &= ",tb4.G0C333 as tb4_G0C333"
        sql &= ",tb4.G0C334 as tb4_G0C334"
        sql &= ",tb4.G0C335 as tb4_G0C335"
        sql &= ",tb4.G0C336 as tb4_G0C336"
        sql &= ",tb4.G0C337 as tb4_G0C337"
        sql &= ",tb4.G0C338 as tb4_G0C338"
        sql &= ",tb4.G0C339 as tb4_G0C339"
        sql &= ",tb4.G0C340 as tb4_G0C340"
        sql &= ",tb4.G0C341 as tb4_G0C341"
        sql &= ",tb4.G0C342 as tb4_G0C342"
        sql &= ",tb4.G0C343 as tb4_G0C343"
        sql &= ",tb4.G0C344 as tb4_G0C344"
        sql &= ",tb4.G0C345 as tb4_G0C345"
        sql &= ",tb4.G0C346 as tb4_G0C346"
        sql &= ",tb4.G0C347 as tb4_G0C347"
        ' G0C627–G0C631 are listed between G0C548 and G0C549; order in the select list does not
        ' matter because every value is read by alias, not by position.
        sql &= ",tb5.G0C510 as tb5_G0C510"
        sql &= ",tb5.G0C511 as tb5_G0C511"
        sql &= ",tb5.G0C512 as tb5_G0C512"
        sql &= ",tb5.G0C513 as tb5_G0C513"
        sql &= ",tb5.G0C514 as tb5_G0C514"
        sql &= ",tb5.G0C515 as tb5_G0C515"
        sql &= ",tb5.G0C516 as tb5_G0C516"
        sql &= ",tb5.G0C517 as tb5_G0C517"
        sql &= ",tb5.G0C518 as tb5_G0C518"
        sql &= ",tb5.G0C519 as tb5_G0C519"
        sql &= ",tb5.G0C520 as tb5_G0C520"
        sql &= ",tb5.G0C521 as tb5_G0C521"
        sql &= ",tb5.G0C522 as tb5_G0C522"
        sql &= ",tb5.G0C523 as tb5_G0C523"
        sql &= ",tb5.G0C524 as tb5_G0C524"
        sql &= ",tb5.G0C525 as tb5_G0C525"
        sql &= ",tb5.G0C526 as tb5_G0C526"
        sql &= ",tb5.G0C527 as tb5_G0C527"
        sql &= ",tb5.G0C528 as tb5_G0C528"
        sql &= ",tb5.G0C529 as tb5_G0C529"
        sql &= ",tb5.G0C530 as tb5_G0C530"
        sql &= ",tb5.G0C531 as tb5_G0C531"
        sql &= ",tb5.G0C532 as tb5_G0C532"
        sql &= ",tb5.G0C533 as tb5_G0C533"
        sql &= ",tb5.G0C534 as tb5_G0C534"
        sql &= ",tb5.G0C535 as tb5_G0C535"
        sql &= ",tb5.G0C536 as tb5_G0C536"
        sql &= ",tb5.G0C537 as tb5_G0C537"
        sql &= ",tb5.G0C538 as tb5_G0C538"
        sql &= ",tb5.G0C539 as tb5_G0C539"
        sql &= ",tb5.G0C540 as tb5_G0C540"
        sql &= ",tb5.G0C541 as tb5_G0C541"
        sql &= ",tb5.G0C542 as tb5_G0C542"
        sql &= ",tb5.G0C543 as tb5_G0C543"
        sql &= ",tb5.G0C544 as tb5_G0C544"
        sql &= ",tb5.G0C545 as tb5_G0C545"
        sql &= ",tb5.G0C546 as tb5_G0C546"
        sql &= ",tb5.G0C547 as tb5_G0C547"
        sql &= ",tb5.G0C548 as tb5_G0C548"
        sql &= ",tb5.G0C627 as tb5_G0C627"
        sql &= ",tb5.G0C628 as tb5_G0C628"
        sql &= ",tb5.G0C629 as tb5_G0C629"
        sql &= ",tb5.G0C630 as tb5_G0C630"
        sql &= ",tb5.G0C631 as tb5_G0C631"
        sql &= ",tb5.G0C549 as tb5_G0C549"
        sql &= ",tb5.G0C550 as tb5_G0C550"
        sql &= ",tb5.G0C551 as tb5_G0C551"
        sql &= ",tb5.G0C552 as tb5_G0C552"
        sql &= ",tb5.G0C553 as tb5_G0C553"
        sql &= ",tb5.G0C554 as tb5_G0C554"
        sql &= ",tb5.G0C555 as tb5_G0C555"
        sql &= ",tb5.G0C556 as tb5_G0C556"
        sql &= ",tb5.G0C557 as tb5_G0C557"
        sql &= ",tb5.G0C558 as tb5_G0C558"
        ' Inner joins mean a row comes back only when all five tables hold a record with the same
        ' TUKI, TCD and HCD; if any table has more than one such record, the join yields one row
        ' per combination and the updates below run once per combination.
        sql &= " from GETUC0 as tb1"
        sql &= " inner join GETUC02 as tb2 on tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        sql &= " inner join GETUC03 as tb3 on tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        sql &= " inner join GETUC04 as tb4 on tb1.TUKI =  tb4.TUKI and tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD"
        sql &= " inner join GETUC05 as tb5 on tb1.TUKI =  tb5.TUKI and tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD"
        ' The filter is spliced in as text: YearMonth is quoted, with each single quote doubled
        ' (O'X becomes O''X) so it stays one SQL literal, while PrefectureCode and InsurerNumber
        ' are inserted unquoted through ToString, so they must render as plain numbers.
        sql = sql & " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"
        Try
            ' The returned reader stays open for the whole loop, and the UPDATE statements are
            ' issued through the same _database while it is still positioned on the select's
            ' results.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows nothing is updated, and the method still reaches flag = True.
            If dr.HasRows Then
                While dr.Read
                    ' Each source value is converted with CDec, so a NULL column (DBNull) or a
                    ' non-numeric value makes the conversion throw; the Catch then wraps that
                    ' error, and any updates already sent for earlier rows remain sent.
                    Dim 社010 = CDec(dr("tb1_G0C001"))
                    Dim 社020 = CDec(dr("tb1_G0C002"))
                    Dim 社030 = CDec(dr("tb1_G0C003"))
                    Dim 社060 = CDec(dr("tb1_G0C006"))
                    Dim 国020 = CDec(dr("tb1_G0C182"))
                    Dim 国030 = CDec(dr("tb1_G0C183"))
                    Dim 国060 = CDec(dr("tb1_G0C186"))
                    Dim 後020 = CDec(dr("tb1_G0C094"))
                    Dim 後030 = CDec(dr("tb1_G0C095"))
                    Dim 後060 = CDec(dr("tb1_G0C098"))
                    Dim 生020 = CDec(dr("tb1_G0C007"))
                    Dim 生030 = CDec(dr("tb1_G0C008"))
                    Dim 生040 = CDec(dr("tb1_G0C009"))
                    Dim 生070 = CDec(dr("tb1_G0C012"))
                    ' Values from tb5 (GETUC05) feed both the GETUC0 totals further down and the
                    ' GETUC05 update at the end.
                    Dim 公入 = CDec(dr("tb5_G0C510"))
                    Dim 公021 = CDec(dr("tb5_G0C511"))
                    Dim 公022 = CDec(dr("tb5_G0C512"))
                    Dim 公040 = CDec(dr("tb5_G0C514"))
                    Dim 公051 = CDec(dr("tb5_G0C515"))
                    Dim 公052 = CDec(dr("tb5_G0C516"))
                    Dim 公053 = CDec(dr("tb5_G0C517"))
                    Dim 公070 = CDec(dr("tb5_G0C519"))
                    Dim 公081 = CDec(dr("tb5_G0C520"))
                    Dim 公082 = CDec(dr("tb5_G0C521"))
                    Dim 公083 = CDec(dr("tb5_G0C522"))
                    Dim 公101 = CDec(dr("tb5_G0C524"))
                    Dim 公102 = CDec(dr("tb5_G0C525"))
                    Dim 公103 = CDec(dr("tb5_G0C526"))
                    Dim 公104 = CDec(dr("tb5_G0C527"))
                    Dim 公120 = CDec(dr("tb5_G0C529"))
                    Dim 生100 = CDec(dr("tb1_G0C013"))
                    Dim 生110 = CDec(dr("tb1_G0C014"))
                    Dim 生120 = CDec(dr("tb1_G0C015"))
                    Dim 生150 = CDec(dr("tb1_G0C018"))
                    Dim 特020 = CDec(dr("tb1_G0C145"))
                    Dim 特030 = CDec(dr("tb1_G0C146"))
                    Dim 特060 = CDec(dr("tb1_G0C150"))
                    Dim 他010 = CDec(dr("tb1_G0C099"))
                    Dim 他020 = CDec(dr("tb1_G0C100"))
                    Dim 他030 = CDec(dr("tb1_G0C101"))
                    Dim 他060 = CDec(dr("tb1_G0C104"))
                    Dim 帯入 = CDec(dr("tb5_G0C530"))
                    Dim 帯021 = CDec(dr("tb5_G0C531"))
                    Dim 帯022 = CDec(dr("tb5_G0C532"))
                    Dim 帯040 = CDec(dr("tb5_G0C534"))
                    Dim 帯060 = CDec(dr("tb5_G0C536"))
                    Dim 帯071 = CDec(dr("tb5_G0C537"))
                    Dim 帯090 = CDec(dr("tb5_G0C539"))
                    Dim 帯101 = CDec(dr("tb5_G0C540"))
                    Dim 帯102 = CDec(dr("tb5_G0C541"))
                    Dim 帯120 = CDec(dr("tb5_G0C543"))
                    Dim 帯131 = CDec(dr("tb5_G0C544"))
                    Dim 帯132 = CDec(dr("tb5_G0C545"))
                    Dim 帯133 = CDec(dr("tb5_G0C546"))
                    Dim 帯151 = CDec(dr("tb5_G0C548"))
                    Dim 看処 = CDec(dr("tb5_G0C628"))
                    Dim 看移 = CDec(dr("tb5_G0C629"))
                    Dim 看170 = CDec(dr("tb5_G0C631"))
                    Dim 一入 = CDec(dr("tb5_G0C549"))
                    Dim 一020 = CDec(dr("tb5_G0C550"))
                    Dim 一021 = CDec(dr("tb5_G0C551"))
                    Dim 一023 = CDec(dr("tb5_G0C553"))
                    ' The tb2 (GETUC02) group feeds only the GETUC02 update.
                    Dim 国入 = CDec(dr("tb2_G0C187"))
                    Dim 国021 = CDec(dr("tb2_G0C188"))
                    Dim 国022 = CDec(dr("tb2_G0C189"))
                    Dim 国050 = CDec(dr("tb2_G0C192"))
                    Dim 国061 = CDec(dr("tb2_G0C194"))
                    Dim 国062 = CDec(dr("tb2_G0C195"))
                    Dim 国080 = CDec(dr("tb2_G0C198"))
                    Dim 国091 = CDec(dr("tb2_G0C199"))
                    Dim 国092 = CDec(dr("tb2_G0C200"))
                    Dim 国110 = CDec(dr("tb2_G0C203"))
                    Dim 国170 = CDec(dr("tb2_G0C216"))
                    Dim 国181 = CDec(dr("tb2_G0C217"))
                    Dim 国182 = CDec(dr("tb2_G0C218"))
                    Dim 国213 = CDec(dr("tb2_G0C221"))
                    Dim 国221 = CDec(dr("tb2_G0C223"))
                    Dim 国222 = CDec(dr("tb2_G0C224"))
                    Dim 国240 = CDec(dr("tb2_G0C227"))
                    Dim 国251 = CDec(dr("tb2_G0C228"))
                    Dim 国252 = CDec(dr("tb2_G0C229"))
                    Dim 国253 = CDec(dr("tb2_G0C230"))
                    Dim 国270 = CDec(dr("tb2_G0C233"))
                    ' The tb3 (GETUC03) group feeds only the GETUC03 update; 後060B is read from
                    ' tb3 and is separate from 後060, which comes from tb1.
                    Dim 後入 = CDec(dr("tb3_G0C241"))
                    Dim 後021 = CDec(dr("tb3_G0C242"))
                    Dim 後022 = CDec(dr("tb3_G0C243"))
                    Dim 後040 = CDec(dr("tb3_G0C246"))
                    Dim 後060B = CDec(dr("tb3_G0C248"))
                    Dim 後071 = CDec(dr("tb3_G0C249"))
                    Dim 後090 = CDec(dr("tb3_G0C252"))
                    Dim 後101 = CDec(dr("tb3_G0C253"))
                    Dim 後102 = CDec(dr("tb3_G0C254"))
                    Dim 後110 = CDec(dr("tb3_G0C257"))
                    Dim 後190 = CDec(dr("tb3_G0C270"))
                    Dim 後201 = CDec(dr("tb3_G0C271"))
                    Dim 後202 = CDec(dr("tb3_G0C272"))
                    Dim 後220 = CDec(dr("tb3_G0C275"))
                    Dim 後221 = CDec(dr("tb3_G0C277"))
                    Dim 後222 = CDec(dr("tb3_G0C278"))
                    Dim 後240 = CDec(dr("tb3_G0C281"))
                    Dim 後251 = CDec(dr("tb3_G0C282"))
                    Dim 後252 = CDec(dr("tb3_G0C283"))
                    Dim 後253 = CDec(dr("tb3_G0C284"))
                    Dim 後270 = CDec(dr("tb3_G0C287"))
                    ' The tb4 (GETUC04) group feeds only the GETUC04 update, using the same
                    ' arithmetic pattern as the tb2 and tb3 groups.
                    Dim 介入 = CDec(dr("tb4_G0C295"))
                    Dim 介021 = CDec(dr("tb4_G0C296"))
                    Dim 介022 = CDec(dr("tb4_G0C297"))
                    Dim 介040 = CDec(dr("tb4_G0C300"))
                    Dim 介060 = CDec(dr("tb4_G0C302"))
                    Dim 介071 = CDec(dr("tb4_G0C303"))
                    Dim 介090 = CDec(dr("tb4_G0C306"))
                    Dim 介101 = CDec(dr("tb4_G0C307"))
                    Dim 介102 = CDec(dr("tb4_G0C308"))
                    Dim 介110 = CDec(dr("tb4_G0C311"))
                    Dim 介191 = CDec(dr("tb4_G0C324"))
                    Dim 介192 = CDec(dr("tb4_G0C325"))
                    Dim 介193 = CDec(dr("tb4_G0C326"))
                    Dim 介210 = CDec(dr("tb4_G0C329"))
                    Dim 介221 = CDec(dr("tb4_G0C331"))
                    Dim 介222 = CDec(dr("tb4_G0C332"))
                    Dim 介240 = CDec(dr("tb4_G0C335"))
                    Dim 介251 = CDec(dr("tb4_G0C336"))
                    Dim 介252 = CDec(dr("tb4_G0C337"))
                    Dim 介253 = CDec(dr("tb4_G0C338"))
                    Dim 介270 = CDec(dr("tb4_G0C341"))
                    ' Held at zero, so the subtraction below does not change its result, and
                    ' G0C005 is written as 0.
                    Dim 社008S As Decimal
                    社008S = 0
                    ' With 社008S at zero this reduces to 社020 − 社030 − 社060; for example, 100 − 30
                    ' − 0 − 20 gives 50, which is written to G0C004.
                    Dim 社010S = 社020 - 社030 - 社008S - 社060
                    ' Also held at zero; it is subtracted in the G0C184 expression and written to
                    ' G0C185 as 0.
                    Dim 社008C As Decimal
                    社008C = 0
                    ' There is no positive term, so this is the negated sum of 後030 and 後060; 後030
                    ' = 10 and 後060 = 5 give −15, which goes to G0C096.
                    Dim 国008S = 0 - 後030 - 後060
                    ' Built from the 生030, 生040 and 生070 columns despite its prefix, and counted
                    ' as the first part of 計差 below.
                    Dim 後008S = 生030 - 生040 - 生070
                    ' Each of these four differences is written back to GETUC05 (G0C513, G0C518,
                    ' G0C523, G0C528) and is also summed into 計差 for GETUC0.
                    Dim 公差1 = 公021 - 公022 - 公040
                    Dim 公差2 = 公052 - 公053 - 公070
                    Dim 公差3 = 公082 - 公083 - 公101
                    Dim 公差4 = 公103 - 公104 - 公120
                    Dim 生差 = 生110 - 生120 - 生150
                    ' Each of the four 計 sums adds the same six sources in step with the
                    ' differences above. Because of that, 計差 always equals 計020 − 計030 − 計060; for
                    ' example, with one source 50 − 20 − 10 = 20 and another 30 − 5 − 5 = 20, 計差
                    ' is 40 = 80 − 25 − 15.
                    Dim 計入 = 生020 + 生100 + 公入 + 公051 + 公081 + 公102
                    Dim 計020 = 生030 + 生110 + 公021 + 公052 + 公082 + 公103
                    Dim 計030 = 生040 + 生120 + 公022 + 公053 + 公083 + 公104
                    Dim 計差 = 後008S + 生差 + 公差1 + 公差2 + 公差3 + 公差4
                    Dim 計060 = 生070 + 生150 + 公040 + 公070 + 公101 + 公120
                    ' Written to G0C102 and added into the G0C028 total.
                    Dim 他差 = 他020 - 他030 - 他060
                    ' Together with 帯差2, 帯差3 and 一差, these make up the totals written to GETUC05's
                    ' G0C554–G0C558.
                    Dim 帯差1 = 帯021 - 帯022 - 帯040
                    ' There is no positive term here, matching the fact that no 101-column is
                    ' added to G0C555 below; this keeps G0C557 equal to G0C555 − G0C556 − G0C558.
                    Dim 帯差2 = 0 - 帯102 - 帯120
                    Dim 帯差3 = 帯132 - 帯133 - 帯151
                    Dim 一差 = 一020 - 一021 - 一023
                    ' Held at zero; it is subtracted in 国差1 and written to G0C191 as 0.
                    Dim 国008案 As Decimal
                    国008案 = 0
                    Dim 国差1 = 国021 - 国022 - 国008案 - 国050
                    ' Held at zero; it is subtracted in the G0C196 expression and written to
                    ' G0C197 as 0.
                    Dim 国案0 As Decimal
                    国案0 = 0
                    ' Starts from 0, so 国091 is left out of G0C235 while still counting in G0C234;
                    ' 国092 = 7 and 国110 = 3 give −10.
                    Dim 国差2 = 0 - 国092 - 国110
                    Dim 国差3 = 国181 - 国182 - 国213
                    Dim 国差4 = 国252 - 国253 - 国270
                    ' The same zero placeholders are used for GETUC03 as for GETUC02, written to
                    ' G0C245 and G0C251.
                    Dim 後008案 As Decimal
                    後008案 = 0
                    Dim 後差1 = 後021 - 後022 - 後008案 - 後040
                    Dim 後案0 As Decimal
                    後案0 = 0
                    Dim 後差2 = 0 - 後102 - 後110
                    Dim 後差3 = 後201 - 後202 - 後220
                    Dim 後差4 = 後252 - 後253 - 後270
                    ' The same zero placeholders are used for GETUC04, written to G0C299 and
                    ' G0C305.
                    Dim 介008案 As Decimal
                    介008案 = 0
                    Dim 介差1 = 介021 - 介022 - 介008案 - 介040
                    Dim 介案0 As Decimal
                    介案0 = 0
                    Dim 介差2 = 0 - 介102 - 介110
                    Dim 介差3 = 介192 - 介193 - 介210
                    Dim 介差4 = 介252 - 介253 - 介270
                    ' Values are concatenated straight into the SQL text, so each Decimal appears
                    ' in the statement as its string form; the columns set to the literal 0 are
                    ' reset on every run.
                    Dim sqlU As String = "UPDATE GETUC0 SET "
                    sqlU &= " G0C093 =  " & 0
                    sqlU &= ",G0C004 =  " & 社010S
                    sqlU &= ",G0C140 =  " & 0
                    sqlU &= ",G0C005 =  " & 社008S
                    ' In VB, arithmetic binds tighter than &, so the subtraction runs before
                    ' concatenation; 国020 = 90, 国030 = 40, 社008C = 0 and 国060 = 10 append "50",
                    ' not the individual numbers.
                    sqlU &= ",G0C184 =  " & 国020 - 国030 - 社008C - 国060
                    sqlU &= ",G0C185 =  " & 社008C
                    sqlU &= ",G0C096 =  " & 国008S
                    sqlU &= ",G0C097 =  " & 0
                    sqlU &= ",G0C010 =  " & 後008S
                    sqlU &= ",G0C141 =  " & 0
                    sqlU &= ",G0C011 =  " & 0
                    sqlU &= ",G0C016 =  " & 生差
                    sqlU &= ",G0C017 =  " & 0
                    sqlU &= ",G0C019 =  " & 計入
                    sqlU &= ",G0C020 =  " & 計020
                    sqlU &= ",G0C021 =  " & 計030
                    sqlU &= ",G0C022 =  " & 計差
                    sqlU &= ",G0C142 =  " & 0
                    sqlU &= ",G0C023 =  " & 0
                    sqlU &= ",G0C024 =  " & 計060
                    ' Computed inline rather than kept in a variable; it is not included in any of
                    ' the totals below.
                    sqlU &= ",G0C147 =  " & 特020 - 特030 - 特060
                    sqlU &= ",G0C148 =  " & 0
                    sqlU &= ",G0C149 =  " & 0
                    sqlU &= ",G0C102 =  " & 他差
                    sqlU &= ",G0C103 =  " & 0
                    ' Grand totals for GETUC0. With the zero placeholders, G0C028 always equals
                    ' G0C026 − G0C027 − G0C030: 社010S, 国008S, 計差 and 他差 are exactly the 020, 030
                    ' and 060 terms of those three sums differenced group by group.
                    sqlU &= ",G0C025 =  " & 社010 + 後020 + 計入 + 他010
                    sqlU &= ",G0C026 =  " & 社020 + 計020 + 他020
                    sqlU &= ",G0C027 =  " & 社030 + 後030 + 計030 + 他030
                    sqlU &= ",G0C028 =  " & 社010S + 国008S + 計差 + 他差
                    sqlU &= ",G0C143 =  " & 0
                    sqlU &= ",G0C029 =  " & 0
                    sqlU &= ",G0C030 =  " & 社060 + 後060 + 計060 + 他060
                    ' The key comes from this same joined row, so the update lands on the GETUC0
                    ' record the values were read from.
                    sqlU += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each statement is sent separately and no transaction is opened here, so an
                    ' error in a later statement leaves the earlier ones for this row already
                    ' issued.
                    _database.ExecuteSql(sqlU)
                    ' GETUC02 follows the same layout as GETUC03 and GETUC04: one difference per
                    ' group, one reset run of columns, then four totals.
                    sqlU = "UPDATE GETUC02 SET "
                    sqlU &= " G0C180 =  " & 0
                    sqlU &= ",G0C190 =  " & 国差1
                    sqlU &= ",G0C191 =  " & 国008案
                    ' This difference uses the 061/062/080 columns and the zero 国案0; it is not
                    ' part of G0C237.
                    sqlU &= ",G0C196 =  " & 国061 - 国062 - 国案0 - 国080
                    sqlU &= ",G0C197 =  " & 国案0
                    sqlU &= ",G0C201 =  " & 国差2
                    sqlU &= ",G0C202 =  " & 0
                    ' G0C204 through G0C215 are all overwritten with 0 on every run.
                    sqlU &= ",G0C204 =  " & 0
                    sqlU &= ",G0C205 =  " & 0
                    sqlU &= ",G0C206 =  " & 0
                    sqlU &= ",G0C207 =  " & 0
                    sqlU &= ",G0C208 =  " & 0
                    sqlU &= ",G0C209 =  " & 0
                    sqlU &= ",G0C210 =  " & 0
                    sqlU &= ",G0C211 =  " & 0
                    sqlU &= ",G0C212 =  " & 0
                    sqlU &= ",G0C213 =  " & 0
                    sqlU &= ",G0C214 =  " & 0
                    sqlU &= ",G0C215 =  " & 0
                    sqlU &= ",G0C219 =  " & 国差3
                    sqlU &= ",G0C220 =  " & 0
                    sqlU &= ",G0C225 =  " & 国221 - 国222 - 国240
                    sqlU &= ",G0C226 =  " & 0
                    sqlU &= ",G0C231 =  " & 国差4
                    sqlU &= ",G0C232 =  " & 0
                    ' The 入 value and the 091, 170 and 251 columns are summed into one total,
                    ' separately from the 021/181/252 total in G0C235.
                    sqlU &= ",G0C234 =  " & 国入 + 国091 + 国170 + 国251
                    sqlU &= ",G0C235 =  " & 国021 + 国181 + 国252
                    sqlU &= ",G0C236 =  " & 国022 + 国092 + 国182 + 国253
                    ' Because 国差2 has no positive term and 国008案 is zero, this always equals
                    ' G0C235 − G0C236 − G0C239.
                    sqlU &= ",G0C237 =  " & 国差1 + 国差2 + 国差3 + 国差4
                    sqlU &= ",G0C238 =  " & 0
                    sqlU &= ",G0C239 =  " & 国050 + 国110 + 国213 + 国270
                    ' The key is tb2's own PKSEQ from the join, not tb1's.
                    sqlU += " where PKSEQ = " & dr("tb2_PKSEQ") & ";"
                    _database.ExecuteSql(sqlU)
                    ' Same arithmetic as the GETUC02 block, applied to the tb3 values and keyed by
                    ' tb3_PKSEQ.
                    sqlU = "UPDATE GETUC03 SET "
                    sqlU &= " G0C240 =  " & 0
                    sqlU &= ",G0C244 =  " & 後差1
                    sqlU &= ",G0C245 =  " & 後008案
                    ' Uses 後060B from tb3, not 後060 from tb1, and subtracts the zero 後案0.
                    sqlU &= ",G0C250 =  " & 後060B - 後071 - 後案0 - 後090
                    sqlU &= ",G0C251 =  " & 後案0
                    sqlU &= ",G0C255 =  " & 後差2
                    sqlU &= ",G0C256 =  " & 0
                    sqlU &= ",G0C258 =  " & 0
                    sqlU &= ",G0C259 =  " & 0
                    sqlU &= ",G0C260 =  " & 0
                    sqlU &= ",G0C261 =  " & 0
                    sqlU &= ",G0C262 =  " & 0
                    sqlU &= ",G0C263 =  " & 0
                    sqlU &= ",G0C264 =  " & 0
                    sqlU &= ",G0C265 =  " & 0
                    sqlU &= ",G0C266 =  " & 0
                    sqlU &= ",G0C267 =  " & 0
                    sqlU &= ",G0C268 =  " & 0
                    sqlU &= ",G0C269 =  " & 0
                    sqlU &= ",G0C273 =  " & 後差3
                    sqlU &= ",G0C274 =  " & 0
                    sqlU &= ",G0C279 =  " & 後221 - 後222 - 後240
                    sqlU &= ",G0C280 =  " & 0
                    sqlU &= ",G0C285 =  " & 後差4
                    sqlU &= ",G0C286 =  " & 0
                    sqlU &= ",G0C288 =  " & 後入 + 後101 + 後190 + 後251
                    sqlU &= ",G0C289 =  " & 後021 + 後201 + 後252
                    sqlU &= ",G0C290 =  " & 後022 + 後102 + 後202 + 後253
                    ' This equals G0C289 − G0C290 − G0C293, for the same reason as G0C237.
                    sqlU &= ",G0C291 =  " & 後差1 + 後差2 + 後差3 + 後差4
                    sqlU &= ",G0C292 =  " & 0
                    sqlU &= ",G0C293 =  " & 後040 + 後110 + 後220 + 後270
                    sqlU += " where PKSEQ = " & dr("tb3_PKSEQ") & ";"
                    _database.ExecuteSql(sqlU)
                    ' Same arithmetic again, applied to the tb4 values and keyed by tb4_PKSEQ.
                    sqlU = "UPDATE GETUC04 SET "
                    sqlU &= " G0C294 =  " & 0
                    sqlU &= ",G0C298 =  " & 介差1
                    sqlU &= ",G0C299 =  " & 介008案
                    sqlU &= ",G0C304 =  " & 介060 - 介071 - 介案0 - 介090
                    sqlU &= ",G0C305 =  " & 介案0
                    sqlU &= ",G0C309 =  " & 介差2
                    sqlU &= ",G0C310 =  " & 0
                    sqlU &= ",G0C312 =  " & 0
                    sqlU &= ",G0C313 =  " & 0
                    sqlU &= ",G0C314 =  " & 0
                    sqlU &= ",G0C315 =  " & 0
                    sqlU &= ",G0C316 =  " & 0
                    sqlU &= ",G0C317 =  " & 0
                    sqlU &= ",G0C318 =  " & 0
                    sqlU &= ",G0C319 =  " & 0
                    sqlU &= ",G0C320 =  " & 0
                    sqlU &= ",G0C321 =  " & 0
                    sqlU &= ",G0C322 =  " & 0
                    sqlU &= ",G0C323 =  " & 0
                    sqlU &= ",G0C327 =  " & 介差3
                    sqlU &= ",G0C328 =  " & 0
                    sqlU &= ",G0C333 =  " & 介221 - 介222 - 介240
                    sqlU &= ",G0C334 =  " & 0
                    sqlU &= ",G0C339 =  " & 介差4
                    sqlU &= ",G0C340 =  " & 0
                    sqlU &= ",G0C342 =  " & 介入 + 介101 + 介191 + 介251
                    sqlU &= ",G0C343 =  " & 介021 + 介192 + 介252
                    sqlU &= ",G0C344 =  " & 介022 + 介102 + 介193 + 介253
                    ' This equals G0C343 − G0C344 − G0C347, matching the GETUC02 and GETUC03
                    ' totals.
                    sqlU &= ",G0C345 =  " & 介差1 + 介差2 + 介差3 + 介差4
                    sqlU &= ",G0C346 =  " & 0
                    sqlU &= ",G0C347 =  " & 介040 + 介110 + 介210 + 介270
                    sqlU += " where PKSEQ = " & dr("tb4_PKSEQ") & ";"
                    _database.ExecuteSql(sqlU)
                    ' GETUC05 gets no zero resets. The 公差 values written here are the same ones
                    ' already summed into GETUC0's G0C022.
                    sqlU = "UPDATE GETUC05 SET "
                    sqlU &= " G0C513 =  " & 公差1
                    sqlU &= ",G0C518 =  " & 公差2
                    sqlU &= ",G0C523 =  " & 公差3
                    sqlU &= ",G0C528 =  " & 公差4
                    sqlU &= ",G0C533 =  " & 帯差1
                    sqlU &= ",G0C538 =  " & 帯060 - 帯071 - 帯090
                    sqlU &= ",G0C542 =  " & 帯差2
                    sqlU &= ",G0C547 =  " & 帯差3
                    ' Computed inline from the 看 columns and not included in the G0C554–G0C558
                    ' totals.
                    sqlU &= ",G0C630 =  " & 看処 - 看移 - 看170
                    sqlU &= ",G0C552 =  " & 一差
                    sqlU &= ",G0C554 =  " & 帯入 + 帯101 + 帯131 + 一入
                    sqlU &= ",G0C555 =  " & 帯021 + 帯132 + 一020
                    sqlU &= ",G0C556 =  " & 帯022 + 帯102 + 帯133 + 一021
                    ' 帯差2 starts at 0 and 帯101 is left out of G0C555, so this equals G0C555 −
                    ' G0C556 − G0C558.
                    sqlU &= ",G0C557 =  " & 帯差1 + 帯差2 + 帯差3 + 一差
                    sqlU &= ",G0C558 =  " & 帯040 + 帯120 + 帯151 + 一023
                    sqlU += " where PKSEQ = " & dr("tb5_PKSEQ") & ";"
                    _database.ExecuteSql(sqlU)
                End While
            End If
            ' This is reached only when the reader had no rows or every row's five updates were
            ' sent without an exception.
            flag = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so the cause stays available to the caller.
            Throw New Exception("GC0更41 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path; it stays
            ' Nothing only if ExecuteSql2 itself threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' An exception skips this line, so the only value ever returned is True.
        Return flag
    End Function

End Class
