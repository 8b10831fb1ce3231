Imports System.Data.Odbc
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' 月年累計金額の更新
    ''' </summary>
    Public Function GC0更41_AK(ByVal g保険者選択 As Integer) As Boolean

        'SQL文
        Dim dr As OdbcDataReader = Nothing
        ' The method only ever returns True or throws, because the Catch below always rethrows. It
        ' also returns True when no joined row exists and nothing was written.
        Dim retValue As Boolean = False

        ' The query text is built up in strSQL by appending. The finished string holds a single
        ' SELECT over the five joined tables, ends in a semicolon, and is executed once.
        Dim strSQL As String = ""

        ' One string serves all five UPDATE statements of a row. Each block reassigns it from
        ' "UPDATE <table> SET " before appending, so text from the previous table never carries
        ' over.
        Dim str更新SQL As String

        ' Each selected column carries an alias of table prefix plus column name, for example
        ' tb5_G0C510. dr.Item looks values up by that alias, so renaming an alias here breaks the
        ' matching CDec read.
        strSQL = "select "
        ' Of the key columns selected here, tb1_TUKI, tb1_TCD and tb1_HCD are the ones read back,
        ' to build the WHERE clause of every UPDATE.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' Columns in this list follow the table's own group order, not numeric order; G0C140 sits
        ' between G0C004 and G0C005. Position does not matter to the loop, which fetches each
        ' value by alias, so a new column can go anywhere as long as its alias is unique.
        strSQL += ",tb1.G0C093 as tb1_G0C093"
        strSQL += ",tb1.G0C001 as tb1_G0C001"
        strSQL += ",tb1.G0C002 as tb1_G0C002"
        strSQL += ",tb1.G0C003 as tb1_G0C003"
        strSQL += ",tb1.G0C004 as tb1_G0C004"
        strSQL += ",tb1.G0C140 as tb1_G0C140"
        strSQL += ",tb1.G0C005 as tb1_G0C005"
        strSQL += ",tb1.G0C006 as tb1_G0C006"
        strSQL += ",tb1.G0C181 as tb1_G0C181"
        strSQL += ",tb1.G0C182 as tb1_G0C182"
        strSQL += ",tb1.G0C183 as tb1_G0C183"
        strSQL += ",tb1.G0C184 as tb1_G0C184"
        strSQL += ",tb1.G0C185 as tb1_G0C185"
        strSQL += ",tb1.G0C186 as tb1_G0C186"
        strSQL += ",tb1.G0C094 as tb1_G0C094"
        strSQL += ",tb1.G0C095 as tb1_G0C095"
        strSQL += ",tb1.G0C096 as tb1_G0C096"
        strSQL += ",tb1.G0C097 as tb1_G0C097"
        strSQL += ",tb1.G0C098 as tb1_G0C098"
        strSQL += ",tb1.G0C007 as tb1_G0C007"
        strSQL += ",tb1.G0C008 as tb1_G0C008"
        strSQL += ",tb1.G0C009 as tb1_G0C009"
        strSQL += ",tb1.G0C010 as tb1_G0C010"
        strSQL += ",tb1.G0C141 as tb1_G0C141"
        strSQL += ",tb1.G0C011 as tb1_G0C011"
        strSQL += ",tb1.G0C012 as tb1_G0C012"
        strSQL += ",tb1.G0C013 as tb1_G0C013"
        strSQL += ",tb1.G0C014 as tb1_G0C014"
        strSQL += ",tb1.G0C015 as tb1_G0C015"
        strSQL += ",tb1.G0C016 as tb1_G0C016"
        strSQL += ",tb1.G0C017 as tb1_G0C017"
        strSQL += ",tb1.G0C018 as tb1_G0C018"
        strSQL += ",tb1.G0C019 as tb1_G0C019"
        strSQL += ",tb1.G0C020 as tb1_G0C020"
        strSQL += ",tb1.G0C021 as tb1_G0C021"
        strSQL += ",tb1.G0C022 as tb1_G0C022"
        strSQL += ",tb1.G0C142 as tb1_G0C142"
        strSQL += ",tb1.G0C023 as tb1_G0C023"
        strSQL += ",tb1.G0C024 as tb1_G0C024"
        strSQL += ",tb1.G0C144 as tb1_G0C144"
        strSQL += ",tb1.G0C145 as tb1_G0C145"
        strSQL += ",tb1.G0C146 as tb1_G0C146"
        strSQL += ",tb1.G0C147 as tb1_G0C147"
        strSQL += ",tb1.G0C148 as tb1_G0C148"
        strSQL += ",tb1.G0C149 as tb1_G0C149"
        strSQL += ",tb1.G0C150 as tb1_G0C150"
        strSQL += ",tb1.G0C099 as tb1_G0C099"
        strSQL += ",tb1.G0C100 as tb1_G0C100"
        strSQL += ",tb1.G0C101 as tb1_G0C101"
        strSQL += ",tb1.G0C102 as tb1_G0C102"
        strSQL += ",tb1.G0C103 as tb1_G0C103"
        strSQL += ",tb1.G0C104 as tb1_G0C104"
        strSQL += ",tb1.G0C025 as tb1_G0C025"
        strSQL += ",tb1.G0C026 as tb1_G0C026"
        strSQL += ",tb1.G0C027 as tb1_G0C027"
        strSQL += ",tb1.G0C028 as tb1_G0C028"
        strSQL += ",tb1.G0C143 as tb1_G0C143"
        strSQL += ",tb1.G0C029 as tb1_G0C029"
        strSQL += ",tb1.G0C030 as tb1_G0C030"
        ' tb2 contributes G0C180 followed by G0C187 to G0C239, 54 columns in all. tb3 and tb4
        ' below each contribute 54 consecutive numbers, which is the spacing of 54 between the
        ' three tables' matching columns.
        strSQL += ",tb2.G0C180 as tb2_G0C180"
        strSQL += ",tb2.G0C187 as tb2_G0C187"
        strSQL += ",tb2.G0C188 as tb2_G0C188"
        strSQL += ",tb2.G0C189 as tb2_G0C189"
        strSQL += ",tb2.G0C190 as tb2_G0C190"
        strSQL += ",tb2.G0C191 as tb2_G0C191"
        strSQL += ",tb2.G0C192 as tb2_G0C192"
        strSQL += ",tb2.G0C193 as tb2_G0C193"
        strSQL += ",tb2.G0C194 as tb2_G0C194"
        strSQL += ",tb2.G0C195 as tb2_G0C195"
        strSQL += ",tb2.G0C196 as tb2_G0C196"
        strSQL += ",tb2.G0C197 as tb2_G0C197"
        strSQL += ",tb2.G0C198 as tb2_G0C198"
        strSQL += ",tb2.G0C199 as tb2_G0C199"
        strSQL += ",tb2.G0C200 as tb2_G0C200"
        strSQL += ",tb2.G0C201 as tb2_G0C201"
        strSQL += ",tb2.G0C202 as tb2_G0C202"
        strSQL += ",tb2.G0C203 as tb2_G0C203"
        strSQL += ",tb2.G0C204 as tb2_G0C204"
        strSQL += ",tb2.G0C205 as tb2_G0C205"
        strSQL += ",tb2.G0C206 as tb2_G0C206"
        strSQL += ",tb2.G0C207 as tb2_G0C207"
        strSQL += ",tb2.G0C208 as tb2_G0C208"
        strSQL += ",tb2.G0C209 as tb2_G0C209"
        strSQL += ",tb2.G0C210 as tb2_G0C210"
        strSQL += ",tb2.G0C211 as tb2_G0C211"
        strSQL += ",tb2.G0C212 as tb2_G0C212"
        strSQL += ",tb2.G0C213 as tb2_G0C213"
        strSQL += ",tb2.G0C214 as tb2_G0C214"
        strSQL += ",tb2.G0C215 as tb2_G0C215"
        strSQL += ",tb2.G0C216 as tb2_G0C216"
        strSQL += ",tb2.G0C217 as tb2_G0C217"
        strSQL += ",tb2.G0C218 as tb2_G0C218"
        strSQL += ",tb2.G0C219 as tb2_G0C219"
        strSQL += ",tb2.G0C220 as tb2_G0C220"
        strSQL += ",tb2.G0C221 as tb2_G0C221"
        strSQL += ",tb2.G0C222 as tb2_G0C222"
        strSQL += ",tb2.G0C223 as tb2_G0C223"
        strSQL += ",tb2.G0C224 as tb2_G0C224"
        strSQL += ",tb2.G0C225 as tb2_G0C225"
        strSQL += ",tb2.G0C226 as tb2_G0C226"
        strSQL += ",tb2.G0C227 as tb2_G0C227"
        strSQL += ",tb2.G0C228 as tb2_G0C228"
        strSQL += ",tb2.G0C229 as tb2_G0C229"
        strSQL += ",tb2.G0C230 as tb2_G0C230"
        strSQL += ",tb2.G0C231 as tb2_G0C231"
        strSQL += ",tb2.G0C232 as tb2_G0C232"
        strSQL += ",tb2.G0C233 as tb2_G0C233"
        strSQL += ",tb2.G0C234 as tb2_G0C234"
        strSQL += ",tb2.G0C235 as tb2_G0C235"
        strSQL += ",tb2.G0C236 as tb2_G0C236"
        strSQL += ",tb2.G0C237 as tb2_G0C237"
        strSQL += ",tb2.G0C238 as tb2_G0C238"
        strSQL += ",tb2.G0C239 as tb2_G0C239"
        ' tb3 covers G0C240 to G0C293. Its columns line up one for one with tb2's, 54 numbers
        ' higher, for example G0C242 with G0C188.
        strSQL += ",tb3.G0C240 as tb3_G0C240"
        strSQL += ",tb3.G0C241 as tb3_G0C241"
        strSQL += ",tb3.G0C242 as tb3_G0C242"
        strSQL += ",tb3.G0C243 as tb3_G0C243"
        strSQL += ",tb3.G0C244 as tb3_G0C244"
        strSQL += ",tb3.G0C245 as tb3_G0C245"
        strSQL += ",tb3.G0C246 as tb3_G0C246"
        strSQL += ",tb3.G0C247 as tb3_G0C247"
        strSQL += ",tb3.G0C248 as tb3_G0C248"
        strSQL += ",tb3.G0C249 as tb3_G0C249"
        strSQL += ",tb3.G0C250 as tb3_G0C250"
        strSQL += ",tb3.G0C251 as tb3_G0C251"
        strSQL += ",tb3.G0C252 as tb3_G0C252"
        strSQL += ",tb3.G0C253 as tb3_G0C253"
        strSQL += ",tb3.G0C254 as tb3_G0C254"
        strSQL += ",tb3.G0C255 as tb3_G0C255"
        strSQL += ",tb3.G0C256 as tb3_G0C256"
        strSQL += ",tb3.G0C257 as tb3_G0C257"
        strSQL += ",tb3.G0C258 as tb3_G0C258"
        strSQL += ",tb3.G0C259 as tb3_G0C259"
        strSQL += ",tb3.G0C260 as tb3_G0C260"
        strSQL += ",tb3.G0C261 as tb3_G0C261"
        strSQL += ",tb3.G0C262 as tb3_G0C262"
        strSQL += ",tb3.G0C263 as tb3_G0C263"
        strSQL += ",tb3.G0C264 as tb3_G0C264"
        strSQL += ",tb3.G0C265 as tb3_G0C265"
        strSQL += ",tb3.G0C266 as tb3_G0C266"
        strSQL += ",tb3.G0C267 as tb3_G0C267"
        strSQL += ",tb3.G0C268 as tb3_G0C268"
        strSQL += ",tb3.G0C269 as tb3_G0C269"
        strSQL += ",tb3.G0C270 as tb3_G0C270"
        strSQL += ",tb3.G0C271 as tb3_G0C271"
        strSQL += ",tb3.G0C272 as tb3_G0C272"
        strSQL += ",tb3.G0C273 as tb3_G0C273"
        strSQL += ",tb3.G0C274 as tb3_G0C274"
        strSQL += ",tb3.G0C275 as tb3_G0C275"
        strSQL += ",tb3.G0C276 as tb3_G0C276"
        strSQL += ",tb3.G0C277 as tb3_G0C277"
        strSQL += ",tb3.G0C278 as tb3_G0C278"
        strSQL += ",tb3.G0C279 as tb3_G0C279"
        strSQL += ",tb3.G0C280 as tb3_G0C280"
        strSQL += ",tb3.G0C281 as tb3_G0C281"
        strSQL += ",tb3.G0C282 as tb3_G0C282"
        strSQL += ",tb3.G0C283 as tb3_G0C283"
        strSQL += ",tb3.G0C284 as tb3_G0C284"
        strSQL += ",tb3.G0C285 as tb3_G0C285"
        strSQL += ",tb3.G0C286 as tb3_G0C286"
        strSQL += ",tb3.G0C287 as tb3_G0C287"
        strSQL += ",tb3.G0C288 as tb3_G0C288"
        strSQL += ",tb3.G0C289 as tb3_G0C289"
        strSQL += ",tb3.G0C290 as tb3_G0C290"
        strSQL += ",tb3.G0C291 as tb3_G0C291"
        strSQL += ",tb3.G0C292 as tb3_G0C292"
        strSQL += ",tb3.G0C293 as tb3_G0C293"
        ' tb4 covers G0C294 to G0C347, again 54 above tb3, for example G0C296 with G0C242.
        strSQL += ",tb4.G0C294 as tb4_G0C294"
        strSQL += ",tb4.G0C295 as tb4_G0C295"
        strSQL += ",tb4.G0C296 as tb4_G0C296"
        strSQL += ",tb4.G0C297 as tb4_G0C297"
        strSQL += ",tb4.G0C298 as tb4_G0C298"
        strSQL += ",tb4.G0C299 as tb4_G0C299"
        strSQL += ",tb4.G0C300 as tb4_G0C300"
        strSQL += ",tb4.G0C301 as tb4_G0C301"
        strSQL += ",tb4.G0C302 as tb4_G0C302"
        strSQL += ",tb4.G0C303 as tb4_G0C303"
        strSQL += ",tb4.G0C304 as tb4_G0C304"
        strSQL += ",tb4.G0C305 as tb4_G0C305"
        strSQL += ",tb4.G0C306 as tb4_G0C306"
        strSQL += ",tb4.G0C307 as tb4_G0C307"
        strSQL += ",tb4.G0C308 as tb4_G0C308"
        strSQL += ",tb4.G0C309 as tb4_G0C309"
        strSQL += ",tb4.G0C310 as tb4_G0C310"
        strSQL += ",tb4.G0C311 as tb4_G0C311"
        strSQL += ",tb4.G0C312 as tb4_G0C312"
        strSQL += ",tb4.G0C313 as tb4_G0C313"
        strSQL += ",tb4.G0C314 as tb4_G0C314"
        strSQL += ",tb4.G0C315 as tb4_G0C315"
        strSQL += ",tb4.G0C316 as tb4_G0C316"
        strSQL += ",tb4.G0C317 as tb4_G0C317"
        strSQL += ",tb4.G0C318 as tb4_G0C318"
        strSQL += ",tb4.G0C319 as tb4_G0C319"
        strSQL += ",tb4.G0C320 as tb4_G0C320"
        strSQL += ",tb4.G0C321 as tb4_G0C321"
        strSQL += ",tb4.G0C322 as tb4_G0C322"
        strSQL += ",tb4.G0C323 as tb4_G0C323"
        strSQL += ",tb4.G0C324 as tb4_G0C324"
        strSQL += ",tb4.G0C325 as tb4_G0C325"
        strSQL += ",tb4.G0C326 as tb4_G0C326"
        strSQL += ",tb4.G0C327 as tb4_G0C327"
        strSQL += ",tb4.G0C328 as tb4_G0C328"
        strSQL += ",tb4.G0C329 as tb4_G0C329"
        strSQL += ",tb4.G0C330 as tb4_G0C330"
        strSQL += ",tb4.G0C331 as tb4_G0C331"
        strSQL += ",tb4.G0C332 as tb4_G0C332"
        strSQL += ",tb4.G0C333 as tb4_G0C333"
        strSQL += ",tb4.G0C334 as tb4_G0C334"
        strSQL += ",tb4.G0C335 as tb4_G0C335"
        strSQL += ",tb4.G0C336 as tb4_G0C336"
        strSQL += ",tb4.G0C337 as tb4_G0C337"
        strSQL += ",tb4.G0C338 as tb4_G0C338"
        strSQL += ",tb4.G0C339 as tb4_G0C339"
        strSQL += ",tb4.G0C340 as tb4_G0C340"
        strSQL += ",tb4.G0C341 as tb4_G0C341"
        strSQL += ",tb4.G0C342 as tb4_G0C342"
        strSQL += ",tb4.G0C343 as tb4_G0C343"
        strSQL += ",tb4.G0C344 as tb4_G0C344"
        strSQL += ",tb4.G0C345 as tb4_G0C345"
        strSQL += ",tb4.G0C346 as tb4_G0C346"
        strSQL += ",tb4.G0C347 as tb4_G0C347"
        ' tb5 does not follow the 54-column pattern. Its columns G0C510 to G0C529 form four groups
        ' of five with no column fixed at zero, and those four groups are also summed into
        ' GETUC0_AK's totals.
        strSQL += ",tb5.G0C510 as tb5_G0C510"
        strSQL += ",tb5.G0C511 as tb5_G0C511"
        strSQL += ",tb5.G0C512 as tb5_G0C512"
        strSQL += ",tb5.G0C513 as tb5_G0C513"
        strSQL += ",tb5.G0C514 as tb5_G0C514"
        strSQL += ",tb5.G0C515 as tb5_G0C515"
        strSQL += ",tb5.G0C516 as tb5_G0C516"
        strSQL += ",tb5.G0C517 as tb5_G0C517"
        strSQL += ",tb5.G0C518 as tb5_G0C518"
        strSQL += ",tb5.G0C519 as tb5_G0C519"
        strSQL += ",tb5.G0C520 as tb5_G0C520"
        strSQL += ",tb5.G0C521 as tb5_G0C521"
        strSQL += ",tb5.G0C522 as tb5_G0C522"
        strSQL += ",tb5.G0C523 as tb5_G0C523"
        strSQL += ",tb5.G0C524 as tb5_G0C524"
        strSQL += ",tb5.G0C525 as tb5_G0C525"
        strSQL += ",tb5.G0C526 as tb5_G0C526"
        strSQL += ",tb5.G0C527 as tb5_G0C527"
        strSQL += ",tb5.G0C528 as tb5_G0C528"
        strSQL += ",tb5.G0C529 as tb5_G0C529"
        strSQL += ",tb5.G0C530 as tb5_G0C530"
        strSQL += ",tb5.G0C531 as tb5_G0C531"
        strSQL += ",tb5.G0C532 as tb5_G0C532"
        strSQL += ",tb5.G0C533 as tb5_G0C533"
        strSQL += ",tb5.G0C534 as tb5_G0C534"
        strSQL += ",tb5.G0C535 as tb5_G0C535"
        strSQL += ",tb5.G0C536 as tb5_G0C536"
        strSQL += ",tb5.G0C537 as tb5_G0C537"
        strSQL += ",tb5.G0C538 as tb5_G0C538"
        strSQL += ",tb5.G0C539 as tb5_G0C539"
        strSQL += ",tb5.G0C540 as tb5_G0C540"
        strSQL += ",tb5.G0C541 as tb5_G0C541"
        strSQL += ",tb5.G0C542 as tb5_G0C542"
        strSQL += ",tb5.G0C543 as tb5_G0C543"
        strSQL += ",tb5.G0C544 as tb5_G0C544"
        strSQL += ",tb5.G0C545 as tb5_G0C545"
        strSQL += ",tb5.G0C546 as tb5_G0C546"
        strSQL += ",tb5.G0C547 as tb5_G0C547"
        strSQL += ",tb5.G0C548 as tb5_G0C548"
        ' G0C627 to G0C631 are listed between G0C548 and G0C549. G0C630 takes the same place in
        ' the GETUC05_AK UPDATE, between G0C547 and G0C552.
        strSQL += ",tb5.G0C627 as tb5_G0C627"
        strSQL += ",tb5.G0C628 as tb5_G0C628"
        strSQL += ",tb5.G0C629 as tb5_G0C629"
        strSQL += ",tb5.G0C630 as tb5_G0C630"
        strSQL += ",tb5.G0C631 as tb5_G0C631"
        strSQL += ",tb5.G0C549 as tb5_G0C549"
        strSQL += ",tb5.G0C550 as tb5_G0C550"
        strSQL += ",tb5.G0C551 as tb5_G0C551"
        strSQL += ",tb5.G0C552 as tb5_G0C552"
        strSQL += ",tb5.G0C553 as tb5_G0C553"
        strSQL += ",tb5.G0C554 as tb5_G0C554"
        strSQL += ",tb5.G0C555 as tb5_G0C555"
        strSQL += ",tb5.G0C556 as tb5_G0C556"
        strSQL += ",tb5.G0C557 as tb5_G0C557"
        strSQL += ",tb5.G0C558 as tb5_G0C558"

        ' tb1 is GETUC0_AK. Only its key columns appear in the WHERE clause, and the joined tables
        ' are reached solely through the join conditions below.
        strSQL += " from GETUC0_AK as tb1"
        ' Each inner join needs a row with the same TUKI, TCD and HCD in that table. If any of the
        ' five tables lacks the row, the query returns nothing and no table is updated, not even
        ' GETUC0_AK.
        strSQL += " inner join GETUC02_AK as tb2 on tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The joins match on TUKI, TCD and HCD only; NENDO, DIV and CHKKEY take no part. If a
        ' table holds two rows for one key, every combination comes back as a separate joined row.
        strSQL += " inner join GETUC03_AK as tb3 on tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        strSQL += " inner join GETUC04_AK as tb4 on tb1.TUKI =  tb4.TUKI and tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD"
        strSQL += " inner join GETUC05_AK as tb5 on tb1.TUKI =  tb5.TUKI and tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD"
        ' The month is quoted as text while TCD and HCD are embedded unquoted, so PrefectureCode
        ' and InsurerNumber must format as plain numbers.
        strSQL = strSQL & " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        ' Only the execution and the update loop sit inside Try. An error while building strSQL
        ' above is raised without the method-name prefix added in the Catch.
        Try
            ' The reader stays open through all five UPDATEs below, so whatever connection
            ' ExecuteSql uses has to accept commands while dr is open.
            dr = _database.ExecuteSql2(strSQL)

            ' When HasRows is False the loop is skipped entirely and control goes straight to
            ' setting the result.
            If dr.HasRows Then
                ' Each joined row triggers all five UPDATEs, keyed by that row's TUKI, TCD and
                ' HCD. If duplicate rows match one key, every pass writes the same target rows and
                ' the last row read decides the stored values.
                Do While dr.Read
                    ' CDec of a DBNull column throws. A null in any column read here stops the
                    ' whole call before this row's updates run.
                    Dim wtb1_G0C001 As Decimal = CDec(dr.Item("tb1_G0C001"))
                    ' G0C002, G0C003 and G0C006 are the inputs to subtotal G0C004 and also feed
                    ' grand totals G0C026, G0C027 and G0C030. G0C001, read just above, is only
                    ' added into G0C025.
                    Dim wtb1_G0C002 As Decimal = CDec(dr.Item("tb1_G0C002"))
                    Dim wtb1_G0C003 As Decimal = CDec(dr.Item("tb1_G0C003"))
                    Dim wtb1_G0C006 As Decimal = CDec(dr.Item("tb1_G0C006"))
                    ' G0C182, G0C183 and G0C186 feed only the inline G0C184 value and no total.
                    Dim wtb1_G0C182 As Decimal = CDec(dr.Item("tb1_G0C182"))
                    Dim wtb1_G0C183 As Decimal = CDec(dr.Item("tb1_G0C183"))
                    Dim wtb1_G0C186 As Decimal = CDec(dr.Item("tb1_G0C186"))
                    ' G0C094 is only added into G0C025. G0C095 and G0C098 form G0C096 and are also
                    ' added into G0C027 and G0C030 respectively.
                    Dim wtb1_G0C094 As Decimal = CDec(dr.Item("tb1_G0C094"))
                    Dim wtb1_G0C095 As Decimal = CDec(dr.Item("tb1_G0C095"))
                    Dim wtb1_G0C098 As Decimal = CDec(dr.Item("tb1_G0C098"))
                    ' G0C007 is only added into G0C019. G0C008, G0C009 and G0C012 form G0C010 and
                    ' also feed G0C020, G0C021 and G0C024.
                    Dim wtb1_G0C007 As Decimal = CDec(dr.Item("tb1_G0C007"))
                    Dim wtb1_G0C008 As Decimal = CDec(dr.Item("tb1_G0C008"))
                    Dim wtb1_G0C009 As Decimal = CDec(dr.Item("tb1_G0C009"))
                    Dim wtb1_G0C012 As Decimal = CDec(dr.Item("tb1_G0C012"))
                    ' For each of the four GETUC05_AK groups from G0C510 to G0C529, the first,
                    ' second, third and fifth columns are read. The fourth, such as G0C513, is
                    ' computed rather than read.
                    Dim wtb5_G0C510 As Decimal = CDec(dr.Item("tb5_G0C510"))
                    Dim wtb5_G0C511 As Decimal = CDec(dr.Item("tb5_G0C511"))
                    Dim wtb5_G0C512 As Decimal = CDec(dr.Item("tb5_G0C512"))
                    Dim wtb5_G0C514 As Decimal = CDec(dr.Item("tb5_G0C514"))
                    Dim wtb5_G0C515 As Decimal = CDec(dr.Item("tb5_G0C515"))
                    Dim wtb5_G0C516 As Decimal = CDec(dr.Item("tb5_G0C516"))
                    Dim wtb5_G0C517 As Decimal = CDec(dr.Item("tb5_G0C517"))
                    Dim wtb5_G0C519 As Decimal = CDec(dr.Item("tb5_G0C519"))
                    Dim wtb5_G0C520 As Decimal = CDec(dr.Item("tb5_G0C520"))
                    Dim wtb5_G0C521 As Decimal = CDec(dr.Item("tb5_G0C521"))
                    Dim wtb5_G0C522 As Decimal = CDec(dr.Item("tb5_G0C522"))
                    Dim wtb5_G0C524 As Decimal = CDec(dr.Item("tb5_G0C524"))
                    Dim wtb5_G0C525 As Decimal = CDec(dr.Item("tb5_G0C525"))
                    Dim wtb5_G0C526 As Decimal = CDec(dr.Item("tb5_G0C526"))
                    Dim wtb5_G0C527 As Decimal = CDec(dr.Item("tb5_G0C527"))
                    Dim wtb5_G0C529 As Decimal = CDec(dr.Item("tb5_G0C529"))
                    ' The G0C013 group is read in the same way as the G0C007 group and feeds the
                    ' same totals in the same positions.
                    Dim wtb1_G0C013 As Decimal = CDec(dr.Item("tb1_G0C013"))
                    Dim wtb1_G0C014 As Decimal = CDec(dr.Item("tb1_G0C014"))
                    Dim wtb1_G0C015 As Decimal = CDec(dr.Item("tb1_G0C015"))
                    Dim wtb1_G0C018 As Decimal = CDec(dr.Item("tb1_G0C018"))
                    ' G0C145, G0C146 and G0C150 feed only the inline G0C147 value.
                    Dim wtb1_G0C145 As Decimal = CDec(dr.Item("tb1_G0C145"))
                    Dim wtb1_G0C146 As Decimal = CDec(dr.Item("tb1_G0C146"))
                    Dim wtb1_G0C150 As Decimal = CDec(dr.Item("tb1_G0C150"))
                    ' The G0C099 group feeds G0C102 and the grand totals G0C025 to G0C030
                    ' directly, without passing through G0C019 to G0C024.
                    Dim wtb1_G0C099 As Decimal = CDec(dr.Item("tb1_G0C099"))
                    Dim wtb1_G0C100 As Decimal = CDec(dr.Item("tb1_G0C100"))
                    Dim wtb1_G0C101 As Decimal = CDec(dr.Item("tb1_G0C101"))
                    Dim wtb1_G0C104 As Decimal = CDec(dr.Item("tb1_G0C104"))
                    ' GETUC05_AK columns from G0C530 onward feed only GETUC05_AK's own subtotals
                    ' and its totals G0C554 to G0C558. None of them reaches GETUC0_AK.
                    Dim wtb5_G0C530 As Decimal = CDec(dr.Item("tb5_G0C530"))
                    Dim wtb5_G0C531 As Decimal = CDec(dr.Item("tb5_G0C531"))
                    Dim wtb5_G0C532 As Decimal = CDec(dr.Item("tb5_G0C532"))
                    Dim wtb5_G0C534 As Decimal = CDec(dr.Item("tb5_G0C534"))
                    Dim wtb5_G0C536 As Decimal = CDec(dr.Item("tb5_G0C536"))
                    Dim wtb5_G0C537 As Decimal = CDec(dr.Item("tb5_G0C537"))
                    Dim wtb5_G0C539 As Decimal = CDec(dr.Item("tb5_G0C539"))
                    Dim wtb5_G0C540 As Decimal = CDec(dr.Item("tb5_G0C540"))
                    Dim wtb5_G0C541 As Decimal = CDec(dr.Item("tb5_G0C541"))
                    Dim wtb5_G0C543 As Decimal = CDec(dr.Item("tb5_G0C543"))
                    Dim wtb5_G0C544 As Decimal = CDec(dr.Item("tb5_G0C544"))
                    Dim wtb5_G0C545 As Decimal = CDec(dr.Item("tb5_G0C545"))
                    Dim wtb5_G0C546 As Decimal = CDec(dr.Item("tb5_G0C546"))
                    Dim wtb5_G0C548 As Decimal = CDec(dr.Item("tb5_G0C548"))
                    ' G0C628, G0C629 and G0C631 feed only the inline G0C630 value.
                    Dim wtb5_G0C628 As Decimal = CDec(dr.Item("tb5_G0C628"))
                    Dim wtb5_G0C629 As Decimal = CDec(dr.Item("tb5_G0C629"))
                    Dim wtb5_G0C631 As Decimal = CDec(dr.Item("tb5_G0C631"))
                    ' The G0C549 group is the last of the four groups added into G0C554 to G0C558.
                    Dim wtb5_G0C549 As Decimal = CDec(dr.Item("tb5_G0C549"))
                    Dim wtb5_G0C550 As Decimal = CDec(dr.Item("tb5_G0C550"))
                    Dim wtb5_G0C551 As Decimal = CDec(dr.Item("tb5_G0C551"))
                    Dim wtb5_G0C553 As Decimal = CDec(dr.Item("tb5_G0C553"))
                    ' From GETUC02_AK only the inputs of its subtotals and totals are read.
                    ' Columns that the UPDATE overwrites with 0, such as G0C204 to G0C215, are not
                    ' read.
                    Dim wtb2_G0C187 As Decimal = CDec(dr.Item("tb2_G0C187"))
                    Dim wtb2_G0C188 As Decimal = CDec(dr.Item("tb2_G0C188"))
                    Dim wtb2_G0C189 As Decimal = CDec(dr.Item("tb2_G0C189"))
                    Dim wtb2_G0C192 As Decimal = CDec(dr.Item("tb2_G0C192"))
                    Dim wtb2_G0C194 As Decimal = CDec(dr.Item("tb2_G0C194"))
                    Dim wtb2_G0C195 As Decimal = CDec(dr.Item("tb2_G0C195"))
                    Dim wtb2_G0C198 As Decimal = CDec(dr.Item("tb2_G0C198"))
                    Dim wtb2_G0C199 As Decimal = CDec(dr.Item("tb2_G0C199"))
                    Dim wtb2_G0C200 As Decimal = CDec(dr.Item("tb2_G0C200"))
                    Dim wtb2_G0C203 As Decimal = CDec(dr.Item("tb2_G0C203"))
                    Dim wtb2_G0C216 As Decimal = CDec(dr.Item("tb2_G0C216"))
                    Dim wtb2_G0C217 As Decimal = CDec(dr.Item("tb2_G0C217"))
                    Dim wtb2_G0C218 As Decimal = CDec(dr.Item("tb2_G0C218"))
                    Dim wtb2_G0C221 As Decimal = CDec(dr.Item("tb2_G0C221"))
                    Dim wtb2_G0C223 As Decimal = CDec(dr.Item("tb2_G0C223"))
                    Dim wtb2_G0C224 As Decimal = CDec(dr.Item("tb2_G0C224"))
                    Dim wtb2_G0C227 As Decimal = CDec(dr.Item("tb2_G0C227"))
                    Dim wtb2_G0C228 As Decimal = CDec(dr.Item("tb2_G0C228"))
                    Dim wtb2_G0C229 As Decimal = CDec(dr.Item("tb2_G0C229"))
                    Dim wtb2_G0C230 As Decimal = CDec(dr.Item("tb2_G0C230"))
                    Dim wtb2_G0C233 As Decimal = CDec(dr.Item("tb2_G0C233"))
                    ' The GETUC03_AK reads mirror GETUC02_AK's, each column number 54 higher, for
                    ' example G0C241 with G0C187.
                    Dim wtb3_G0C241 As Decimal = CDec(dr.Item("tb3_G0C241"))
                    Dim wtb3_G0C242 As Decimal = CDec(dr.Item("tb3_G0C242"))
                    Dim wtb3_G0C243 As Decimal = CDec(dr.Item("tb3_G0C243"))
                    Dim wtb3_G0C246 As Decimal = CDec(dr.Item("tb3_G0C246"))
                    Dim wtb3_G0C248 As Decimal = CDec(dr.Item("tb3_G0C248"))
                    Dim wtb3_G0C249 As Decimal = CDec(dr.Item("tb3_G0C249"))
                    Dim wtb3_G0C252 As Decimal = CDec(dr.Item("tb3_G0C252"))
                    Dim wtb3_G0C253 As Decimal = CDec(dr.Item("tb3_G0C253"))
                    Dim wtb3_G0C254 As Decimal = CDec(dr.Item("tb3_G0C254"))
                    Dim wtb3_G0C257 As Decimal = CDec(dr.Item("tb3_G0C257"))
                    Dim wtb3_G0C270 As Decimal = CDec(dr.Item("tb3_G0C270"))
                    Dim wtb3_G0C271 As Decimal = CDec(dr.Item("tb3_G0C271"))
                    Dim wtb3_G0C272 As Decimal = CDec(dr.Item("tb3_G0C272"))
                    Dim wtb3_G0C275 As Decimal = CDec(dr.Item("tb3_G0C275"))
                    Dim wtb3_G0C277 As Decimal = CDec(dr.Item("tb3_G0C277"))
                    Dim wtb3_G0C278 As Decimal = CDec(dr.Item("tb3_G0C278"))
                    Dim wtb3_G0C281 As Decimal = CDec(dr.Item("tb3_G0C281"))
                    Dim wtb3_G0C282 As Decimal = CDec(dr.Item("tb3_G0C282"))
                    Dim wtb3_G0C283 As Decimal = CDec(dr.Item("tb3_G0C283"))
                    Dim wtb3_G0C284 As Decimal = CDec(dr.Item("tb3_G0C284"))
                    Dim wtb3_G0C287 As Decimal = CDec(dr.Item("tb3_G0C287"))
                    ' The GETUC04_AK reads mirror GETUC03_AK's, again 54 higher, for example
                    ' G0C295 with G0C241.
                    Dim wtb4_G0C295 As Decimal = CDec(dr.Item("tb4_G0C295"))
                    Dim wtb4_G0C296 As Decimal = CDec(dr.Item("tb4_G0C296"))
                    Dim wtb4_G0C297 As Decimal = CDec(dr.Item("tb4_G0C297"))
                    Dim wtb4_G0C300 As Decimal = CDec(dr.Item("tb4_G0C300"))
                    Dim wtb4_G0C302 As Decimal = CDec(dr.Item("tb4_G0C302"))
                    Dim wtb4_G0C303 As Decimal = CDec(dr.Item("tb4_G0C303"))
                    Dim wtb4_G0C306 As Decimal = CDec(dr.Item("tb4_G0C306"))
                    Dim wtb4_G0C307 As Decimal = CDec(dr.Item("tb4_G0C307"))
                    Dim wtb4_G0C308 As Decimal = CDec(dr.Item("tb4_G0C308"))
                    Dim wtb4_G0C311 As Decimal = CDec(dr.Item("tb4_G0C311"))
                    Dim wtb4_G0C324 As Decimal = CDec(dr.Item("tb4_G0C324"))
                    Dim wtb4_G0C325 As Decimal = CDec(dr.Item("tb4_G0C325"))
                    Dim wtb4_G0C326 As Decimal = CDec(dr.Item("tb4_G0C326"))
                    Dim wtb4_G0C329 As Decimal = CDec(dr.Item("tb4_G0C329"))
                    Dim wtb4_G0C331 As Decimal = CDec(dr.Item("tb4_G0C331"))
                    Dim wtb4_G0C332 As Decimal = CDec(dr.Item("tb4_G0C332"))
                    Dim wtb4_G0C335 As Decimal = CDec(dr.Item("tb4_G0C335"))
                    Dim wtb4_G0C336 As Decimal = CDec(dr.Item("tb4_G0C336"))
                    Dim wtb4_G0C337 As Decimal = CDec(dr.Item("tb4_G0C337"))
                    Dim wtb4_G0C338 As Decimal = CDec(dr.Item("tb4_G0C338"))
                    Dim wtb4_G0C341 As Decimal = CDec(dr.Item("tb4_G0C341"))

                    ' Columns fixed at zero here (G0C005, G0C185, G0C191, G0C197, G0C245, G0C251,
                    ' G0C299, G0C305) are subtracted inside a subtotal and also written back as 0.
                    ' The subtraction has no effect while they stay zero, and each must be
                    ' declared before the subtotal that uses it.
                    Dim wG0C005 As Decimal = 0
                    ' A subtotal is the second column less the third, fourth and fifth. Example:
                    ' G0C002 1000, G0C003 300, G0C006 50 gives 1000 - 300 - 0 - 50 = 650.
                    Dim wG0C004 As Decimal = wtb1_G0C002 - wtb1_G0C003 - wG0C005 - wtb1_G0C006
                    ' wG0C185 enters only the inline G0C184 expression in the GETUC0_AK UPDATE. It
                    ' is therefore needed before that string is built, not before any subtotal
                    ' here.
                    Dim wG0C185 As Decimal = 0
                    ' This group has no starting amount, so its subtotal is the negated sum of its
                    ' deductions. G0C095 200 and G0C098 30 give -230. G0C201, G0C255, G0C309 and
                    ' G0C542 use the same form.
                    Dim wG0C096 As Decimal = 0 - wtb1_G0C095 - wtb1_G0C098
                    ' Example: G0C008 500, G0C009 120 and G0C012 30 give G0C010 = 500 - 120 - 30 =
                    ' 350. There is no zero-fixed term here; the group's fifth column, G0C011, is
                    ' simply written as 0.
                    Dim wG0C010 As Decimal = wtb1_G0C008 - wtb1_G0C009 - wtb1_G0C012
                    ' The GETUC05_AK groups have no zero-fixed column at all, so each subtotal
                    ' subtracts only two values. Example: G0C511 400, G0C512 100 and G0C514 25
                    ' give G0C513 = 275.
                    Dim wG0C513 As Decimal = wtb5_G0C511 - wtb5_G0C512 - wtb5_G0C514
                    Dim wG0C518 As Decimal = wtb5_G0C516 - wtb5_G0C517 - wtb5_G0C519
                    Dim wG0C523 As Decimal = wtb5_G0C521 - wtb5_G0C522 - wtb5_G0C524
                    Dim wG0C528 As Decimal = wtb5_G0C526 - wtb5_G0C527 - wtb5_G0C529
                    ' Same form as G0C010, for the G0C013 group.
                    Dim wG0C016 As Decimal = wtb1_G0C014 - wtb1_G0C015 - wtb1_G0C018
                    ' Totals G0C019 to G0C024 add the matching column across six groups: two
                    ' groups from GETUC0_AK and four from GETUC05_AK (G0C510 to G0C529).
                    Dim wG0C019 As Decimal = wtb1_G0C007 + wtb1_G0C013 + wtb5_G0C510 + wtb5_G0C515 + wtb5_G0C520 + wtb5_G0C525
                    ' Example: G0C008 100, G0C014 50, G0C511 400, G0C516 0, G0C521 30 and G0C526
                    ' 20 give G0C020 = 600.
                    Dim wG0C020 As Decimal = wtb1_G0C008 + wtb1_G0C014 + wtb5_G0C511 + wtb5_G0C516 + wtb5_G0C521 + wtb5_G0C526
                    Dim wG0C021 As Decimal = wtb1_G0C009 + wtb1_G0C015 + wtb5_G0C512 + wtb5_G0C517 + wtb5_G0C522 + wtb5_G0C527
                    ' G0C022 adds up the six subtotals computed above, so it must come after them.
                    ' Each subtotal is its second column less its third and fourth, so G0C022
                    ' always equals G0C020 - G0C021 - G0C024. Example: 500 - 120 - 30 = 350.
                    Dim wG0C022 As Decimal = wG0C010 + wG0C016 + wG0C513 + wG0C518 + wG0C523 + wG0C528
                    ' G0C024 gathers the deduction subtracted last in each group. Together with
                    ' G0C020 and G0C021 it makes up the difference G0C022.
                    Dim wG0C024 As Decimal = wtb1_G0C012 + wtb1_G0C018 + wtb5_G0C514 + wtb5_G0C519 + wtb5_G0C524 + wtb5_G0C529
                    ' Same subtotal form for the G0C099 group. Its result is written to G0C102 and
                    ' added into G0C028.
                    Dim wG0C102 As Decimal = wtb1_G0C100 - wtb1_G0C101 - wtb1_G0C104
                    ' Subtotal for the GETUC05_AK G0C530 group, written to G0C533 and added into
                    ' G0C557.
                    Dim wG0C533 As Decimal = wtb5_G0C531 - wtb5_G0C532 - wtb5_G0C534
                    ' The G0C540 group has four columns, G0C540 to G0C543. Example: G0C541 80 and
                    ' G0C543 20 give -100.
                    Dim wG0C542 As Decimal = 0 - wtb5_G0C541 - wtb5_G0C543
                    Dim wG0C547 As Decimal = wtb5_G0C545 - wtb5_G0C546 - wtb5_G0C548
                    Dim wG0C552 As Decimal = wtb5_G0C550 - wtb5_G0C551 - wtb5_G0C553
                    ' The GETUC02_AK, GETUC03_AK and GETUC04_AK figures follow one pattern, with
                    ' column numbers shifted by 54 per table, for example G0C190, G0C244 and
                    ' G0C298.
                    Dim wG0C191 As Decimal = 0
                    ' Example: G0C188 900, G0C189 200 and G0C192 100 give 900 - 200 - 0 - 100 =
                    ' 600.
                    Dim wG0C190 As Decimal = wtb2_G0C188 - wtb2_G0C189 - wG0C191 - wtb2_G0C192
                    ' wG0C197 enters only the inline G0C196 expression and is then written back as
                    ' 0.
                    Dim wG0C197 As Decimal = 0
                    ' G0C199 to G0C203 form a group in which G0C199 is counted into G0C234 and
                    ' G0C202 is written as 0.
                    Dim wG0C201 As Decimal = 0 - wtb2_G0C200 - wtb2_G0C203
                    ' The G0C216 group and the G0C228 group below are the two GETUC02_AK groups
                    ' with a full starting amount. Their fifth columns, G0C220 and G0C232, are
                    ' written as 0.
                    Dim wG0C219 As Decimal = wtb2_G0C217 - wtb2_G0C218 - wtb2_G0C221
                    Dim wG0C231 As Decimal = wtb2_G0C229 - wtb2_G0C230 - wtb2_G0C233
                    Dim wG0C245 As Decimal = 0
                    ' GETUC03_AK counterpart of wG0C190, 54 column numbers higher.
                    Dim wG0C244 As Decimal = wtb3_G0C242 - wtb3_G0C243 - wG0C245 - wtb3_G0C246
                    Dim wG0C251 As Decimal = 0
                    ' Counterpart of wG0C201. G0C253 is this group's first column and is added
                    ' into G0C288.
                    Dim wG0C255 As Decimal = 0 - wtb3_G0C254 - wtb3_G0C257
                    Dim wG0C273 As Decimal = wtb3_G0C271 - wtb3_G0C272 - wtb3_G0C275
                    Dim wG0C285 As Decimal = wtb3_G0C283 - wtb3_G0C284 - wtb3_G0C287
                    Dim wG0C299 As Decimal = 0
                    ' GETUC04_AK counterpart of wG0C244.
                    Dim wG0C298 As Decimal = wtb4_G0C296 - wtb4_G0C297 - wG0C299 - wtb4_G0C300
                    Dim wG0C305 As Decimal = 0
                    ' Counterpart of wG0C255. G0C307 is this group's first column and is added
                    ' into G0C342.
                    Dim wG0C309 As Decimal = 0 - wtb4_G0C308 - wtb4_G0C311
                    Dim wG0C327 As Decimal = wtb4_G0C325 - wtb4_G0C326 - wtb4_G0C329
                    Dim wG0C339 As Decimal = wtb4_G0C337 - wtb4_G0C338 - wtb4_G0C341

                    ' No column written by any of the five UPDATEs is also read as an input above.
                    ' Running the method again for the same key therefore writes the same values,
                    ' and the order of the five statements does not change the result.
                    str更新SQL = "UPDATE GETUC0_AK SET "
                    ' Zeroed columns such as G0C093, G0C140 and G0C097 are reset to 0 on every
                    ' run, whatever value they held.
                    str更新SQL = str更新SQL & " G0C093 =  " & 0
                    ' Each & converts the Decimal using the current culture's format. A culture
                    ' with a comma decimal separator would put text like 12,5 into the SET list,
                    ' so amounts with fractions need a period separator.
                    str更新SQL = str更新SQL & ",G0C004 =  " & wG0C004
                    ' G0C140, G0C141, G0C142 and G0C143 are written as 0 together with G0C093.
                    ' Each one sits in this SET list next to the group it borders in the select
                    ' list.
                    str更新SQL = str更新SQL & ",G0C140 =  " & 0
                    ' G0C005 gets wG0C005, which is 0, so the zero subtracted in wG0C004 is also
                    ' the value stored.
                    str更新SQL = str更新SQL & ",G0C005 =  " & wG0C005
                    ' G0C184 and G0C147 are computed inline and are not added into any total
                    ' below. The same holds for G0C196, G0C225, G0C250, G0C279, G0C304, G0C333,
                    ' G0C538 and G0C630.
                    str更新SQL = str更新SQL & ",G0C184 =  " & (wtb1_G0C182 - wtb1_G0C183 - wG0C185 - wtb1_G0C186)
                    str更新SQL = str更新SQL & ",G0C185 =  " & wG0C185
                    ' G0C096 holds the negated sum computed earlier. It is negative whenever
                    ' G0C095 or G0C098 is positive.
                    str更新SQL = str更新SQL & ",G0C096 =  " & wG0C096
                    str更新SQL = str更新SQL & ",G0C097 =  " & 0
                    ' In each group the column right after the subtotal is written as 0. G0C005,
                    ' G0C011, G0C017, G0C023, G0C029, G0C097, G0C103 and G0C185 all follow that
                    ' rule.
                    str更新SQL = str更新SQL & ",G0C010 =  " & wG0C010
                    str更新SQL = str更新SQL & ",G0C141 =  " & 0
                    str更新SQL = str更新SQL & ",G0C011 =  " & 0
                    str更新SQL = str更新SQL & ",G0C016 =  " & wG0C016
                    str更新SQL = str更新SQL & ",G0C017 =  " & 0
                    ' G0C019 to G0C022 and G0C024 are written from locals that also feed the grand
                    ' totals below, so within one statement both sets of figures come from the
                    ' same values.
                    str更新SQL = str更新SQL & ",G0C019 =  " & wG0C019
                    str更新SQL = str更新SQL & ",G0C020 =  " & wG0C020
                    str更新SQL = str更新SQL & ",G0C021 =  " & wG0C021
                    str更新SQL = str更新SQL & ",G0C022 =  " & wG0C022
                    str更新SQL = str更新SQL & ",G0C142 =  " & 0
                    str更新SQL = str更新SQL & ",G0C023 =  " & 0
                    str更新SQL = str更新SQL & ",G0C024 =  " & wG0C024
                    ' Example: G0C145 300, G0C146 40 and G0C150 10 give G0C147 = 250.
                    str更新SQL = str更新SQL & ",G0C147 =  " & (wtb1_G0C145 - wtb1_G0C146 - wtb1_G0C150)
                    ' G0C148 and G0C149 both follow the subtotal G0C147, and both are written as
                    ' 0.
                    str更新SQL = str更新SQL & ",G0C148 =  " & 0
                    str更新SQL = str更新SQL & ",G0C149 =  " & 0
                    ' G0C102 is written here and is also added into G0C028 below.
                    str更新SQL = str更新SQL & ",G0C102 =  " & wG0C102
                    str更新SQL = str更新SQL & ",G0C103 =  " & 0
                    ' The grand totals add four groups: G0C001, G0C094, the six-group total G0C019
                    ' and G0C099. G0C026 has only three terms, matching G0C096 starting from 0
                    ' rather than from a G0C094-group amount.
                    str更新SQL = str更新SQL & ",G0C025 =  " & (wtb1_G0C001 + wtb1_G0C094 + wG0C019 + wtb1_G0C099)
                    ' Example: G0C002 1000, G0C020 600 and G0C100 200 give G0C026 = 1800.
                    str更新SQL = str更新SQL & ",G0C026 =  " & (wtb1_G0C002 + wG0C020 + wtb1_G0C100)
                    ' G0C027 has four terms because the G0C094 group contributes its deduction
                    ' G0C095, even though that group has no starting amount in G0C026.
                    str更新SQL = str更新SQL & ",G0C027 =  " & (wtb1_G0C003 + wtb1_G0C095 + wG0C021 + wtb1_G0C101)
                    ' G0C028 always equals G0C026 - G0C027 - G0C030, because each of its four
                    ' parts is that same difference for its group. Example: 2000 - 600 - 150 =
                    ' 1250.
                    str更新SQL = str更新SQL & ",G0C028 =  " & (wG0C004 + wG0C096 + wG0C022 + wG0C102)
                    ' G0C143 and G0C029 close the grand-total group as zeros, like the fixed
                    ' columns of the other groups.
                    str更新SQL = str更新SQL & ",G0C143 =  " & 0
                    str更新SQL = str更新SQL & ",G0C029 =  " & 0
                    ' Example: G0C006 50, G0C098 30, G0C024 70 and G0C104 0 give G0C030 = 150.
                    str更新SQL = str更新SQL & ",G0C030 =  " & (wtb1_G0C006 + wtb1_G0C098 + wG0C024 + wtb1_G0C104)
                    ' The key comes from the row just read, so all five UPDATEs target the exact
                    ' row set that was joined.
                    str更新SQL += " where TUKI = '" & dr.Item("tb1_TUKI") & "' and TCD = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & ";"
                    ' Each UPDATE runs as its own statement and this method opens no transaction.
                    ' A failure on a later table leaves the earlier tables already written unless
                    ' the caller rolls back.
                    _database.ExecuteSql(str更新SQL)

                    ' The GETUC02_AK UPDATE is built from scratch on the same string. It runs only
                    ' after the GETUC0_AK UPDATE has returned.
                    str更新SQL = "UPDATE GETUC02_AK SET "
                    ' G0C180 and G0C202 here, like G0C240 and G0C294 in the later tables, are
                    ' written as 0 on each run.
                    str更新SQL = str更新SQL & " G0C180 =  " & 0
                    str更新SQL = str更新SQL & ",G0C190 =  " & wG0C190
                    ' G0C191 gets wG0C191, the zero already subtracted inside G0C190.
                    str更新SQL = str更新SQL & ",G0C191 =  " & wG0C191
                    ' Example: G0C194 500, G0C195 50 and G0C198 25 give G0C196 = 500 - 50 - 0 - 25
                    ' = 425.
                    str更新SQL = str更新SQL & ",G0C196 =  " & (wtb2_G0C194 - wtb2_G0C195 - wG0C197 - wtb2_G0C198)
                    str更新SQL = str更新SQL & ",G0C197 =  " & wG0C197
                    ' Negated sum. For example, G0C200 60 and G0C203 15 give -75.
                    str更新SQL = str更新SQL & ",G0C201 =  " & wG0C201
                    str更新SQL = str更新SQL & ",G0C202 =  " & 0
                    ' G0C204 through G0C215 are overwritten with 0. Their selected values do not
                    ' enter any calculation.
                    str更新SQL = str更新SQL & ",G0C204 =  " & 0
                    str更新SQL = str更新SQL & ",G0C205 =  " & 0
                    str更新SQL = str更新SQL & ",G0C206 =  " & 0
                    str更新SQL = str更新SQL & ",G0C207 =  " & 0
                    str更新SQL = str更新SQL & ",G0C208 =  " & 0
                    str更新SQL = str更新SQL & ",G0C209 =  " & 0
                    str更新SQL = str更新SQL & ",G0C210 =  " & 0
                    str更新SQL = str更新SQL & ",G0C211 =  " & 0
                    str更新SQL = str更新SQL & ",G0C212 =  " & 0
                    str更新SQL = str更新SQL & ",G0C213 =  " & 0
                    str更新SQL = str更新SQL & ",G0C214 =  " & 0
                    str更新SQL = str更新SQL & ",G0C215 =  " & 0
                    ' Example: G0C217 300, G0C218 80 and G0C221 20 give G0C219 = 200.
                    str更新SQL = str更新SQL & ",G0C219 =  " & wG0C219
                    str更新SQL = str更新SQL & ",G0C220 =  " & 0
                    ' Inline like G0C196. The G0C222 group stays outside the totals G0C234 to
                    ' G0C239.
                    str更新SQL = str更新SQL & ",G0C225 =  " & (wtb2_G0C223 - wtb2_G0C224 - wtb2_G0C227)
                    str更新SQL = str更新SQL & ",G0C226 =  " & 0
                    str更新SQL = str更新SQL & ",G0C231 =  " & wG0C231
                    str更新SQL = str更新SQL & ",G0C232 =  " & 0
                    ' The totals follow the same structure as GETUC0_AK. G0C235 has three terms
                    ' because G0C201 starts from 0, and G0C237 equals G0C235 - G0C236 - G0C239.
                    str更新SQL = str更新SQL & ",G0C234 =  " & (wtb2_G0C187 + wtb2_G0C199 + wtb2_G0C216 + wtb2_G0C228)
                    str更新SQL = str更新SQL & ",G0C235 =  " & (wtb2_G0C188 + wtb2_G0C217 + wtb2_G0C229)
                    ' G0C236 has four terms because the G0C199 group contributes its deduction
                    ' G0C200, while its starting amount is absent from G0C235.
                    str更新SQL = str更新SQL & ",G0C236 =  " & (wtb2_G0C189 + wtb2_G0C200 + wtb2_G0C218 + wtb2_G0C230)
                    ' This is the sum of the four subtotal locals, so it always agrees with the
                    ' G0C190, G0C201, G0C219 and G0C231 written earlier in the same statement.
                    str更新SQL = str更新SQL & ",G0C237 =  " & (wG0C190 + wG0C201 + wG0C219 + wG0C231)
                    str更新SQL = str更新SQL & ",G0C238 =  " & 0
                    ' Example: G0C192 100, G0C203 15, G0C221 20 and G0C233 0 give G0C239 = 135.
                    str更新SQL = str更新SQL & ",G0C239 =  " & (wtb2_G0C192 + wtb2_G0C203 + wtb2_G0C221 + wtb2_G0C233)
                    ' The key values come from tb1's columns. By the join condition they equal
                    ' GETUC02_AK's own TUKI, TCD and HCD.
                    str更新SQL += " where TUKI = '" & dr.Item("tb1_TUKI") & "' and TCD = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & ";"
                    _database.ExecuteSql(str更新SQL)

                    ' Same build for GETUC03_AK, with every column number 54 above its GETUC02_AK
                    ' counterpart.
                    str更新SQL = "UPDATE GETUC03_AK SET "
                    str更新SQL = str更新SQL & " G0C240 =  " & 0
                    str更新SQL = str更新SQL & ",G0C244 =  " & wG0C244
                    str更新SQL = str更新SQL & ",G0C245 =  " & wG0C245
                    ' Inline counterpart of G0C196, with wG0C251 as the zero term.
                    str更新SQL = str更新SQL & ",G0C250 =  " & (wtb3_G0C248 - wtb3_G0C249 - wG0C251 - wtb3_G0C252)
                    str更新SQL = str更新SQL & ",G0C251 =  " & wG0C251
                    str更新SQL = str更新SQL & ",G0C255 =  " & wG0C255
                    str更新SQL = str更新SQL & ",G0C256 =  " & 0
                    ' G0C258 to G0C269 are the counterparts of GETUC02_AK's G0C204 to G0C215 and
                    ' are likewise written as 0. G0C257 is not among them because it feeds G0C255
                    ' and G0C293.
                    str更新SQL = str更新SQL & ",G0C258 =  " & 0
                    str更新SQL = str更新SQL & ",G0C259 =  " & 0
                    str更新SQL = str更新SQL & ",G0C260 =  " & 0
                    str更新SQL = str更新SQL & ",G0C261 =  " & 0
                    str更新SQL = str更新SQL & ",G0C262 =  " & 0
                    str更新SQL = str更新SQL & ",G0C263 =  " & 0
                    str更新SQL = str更新SQL & ",G0C264 =  " & 0
                    str更新SQL = str更新SQL & ",G0C265 =  " & 0
                    str更新SQL = str更新SQL & ",G0C266 =  " & 0
                    str更新SQL = str更新SQL & ",G0C267 =  " & 0
                    str更新SQL = str更新SQL & ",G0C268 =  " & 0
                    str更新SQL = str更新SQL & ",G0C269 =  " & 0
                    str更新SQL = str更新SQL & ",G0C273 =  " & wG0C273
                    str更新SQL = str更新SQL & ",G0C274 =  " & 0
                    ' Inline counterpart of G0C225. It is not included in G0C288 to G0C293.
                    str更新SQL = str更新SQL & ",G0C279 =  " & (wtb3_G0C277 - wtb3_G0C278 - wtb3_G0C281)
                    str更新SQL = str更新SQL & ",G0C280 =  " & 0
                    str更新SQL = str更新SQL & ",G0C285 =  " & wG0C285
                    str更新SQL = str更新SQL & ",G0C286 =  " & 0
                    ' Same structure again: G0C291 equals G0C289 - G0C290 - G0C293.
                    str更新SQL = str更新SQL & ",G0C288 =  " & (wtb3_G0C241 + wtb3_G0C253 + wtb3_G0C270 + wtb3_G0C282)
                    str更新SQL = str更新SQL & ",G0C289 =  " & (wtb3_G0C242 + wtb3_G0C271 + wtb3_G0C283)
                    str更新SQL = str更新SQL & ",G0C290 =  " & (wtb3_G0C243 + wtb3_G0C254 + wtb3_G0C272 + wtb3_G0C284)
                    str更新SQL = str更新SQL & ",G0C291 =  " & (wG0C244 + wG0C255 + wG0C273 + wG0C285)
                    str更新SQL = str更新SQL & ",G0C292 =  " & 0
                    str更新SQL = str更新SQL & ",G0C293 =  " & (wtb3_G0C246 + wtb3_G0C257 + wtb3_G0C275 + wtb3_G0C287)
                    str更新SQL += " where TUKI = '" & dr.Item("tb1_TUKI") & "' and TCD = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & ";"
                    _database.ExecuteSql(str更新SQL)

                    ' Same build for GETUC04_AK, 54 column numbers above GETUC03_AK.
                    str更新SQL = "UPDATE GETUC04_AK SET "
                    str更新SQL = str更新SQL & " G0C294 =  " & 0
                    str更新SQL = str更新SQL & ",G0C298 =  " & wG0C298
                    str更新SQL = str更新SQL & ",G0C299 =  " & wG0C299
                    str更新SQL = str更新SQL & ",G0C304 =  " & (wtb4_G0C302 - wtb4_G0C303 - wG0C305 - wtb4_G0C306)
                    str更新SQL = str更新SQL & ",G0C305 =  " & wG0C305
                    str更新SQL = str更新SQL & ",G0C309 =  " & wG0C309
                    str更新SQL = str更新SQL & ",G0C310 =  " & 0
                    ' G0C312 to G0C323 are the GETUC04_AK counterparts of G0C258 to G0C269 and are
                    ' written as 0.
                    str更新SQL = str更新SQL & ",G0C312 =  " & 0
                    str更新SQL = str更新SQL & ",G0C313 =  " & 0
                    str更新SQL = str更新SQL & ",G0C314 =  " & 0
                    str更新SQL = str更新SQL & ",G0C315 =  " & 0
                    str更新SQL = str更新SQL & ",G0C316 =  " & 0
                    str更新SQL = str更新SQL & ",G0C317 =  " & 0
                    str更新SQL = str更新SQL & ",G0C318 =  " & 0
                    str更新SQL = str更新SQL & ",G0C319 =  " & 0
                    str更新SQL = str更新SQL & ",G0C320 =  " & 0
                    str更新SQL = str更新SQL & ",G0C321 =  " & 0
                    str更新SQL = str更新SQL & ",G0C322 =  " & 0
                    str更新SQL = str更新SQL & ",G0C323 =  " & 0
                    str更新SQL = str更新SQL & ",G0C327 =  " & wG0C327
                    str更新SQL = str更新SQL & ",G0C328 =  " & 0
                    ' Inline counterpart of G0C279. It stays outside the totals G0C342 to G0C347.
                    str更新SQL = str更新SQL & ",G0C333 =  " & (wtb4_G0C331 - wtb4_G0C332 - wtb4_G0C335)
                    str更新SQL = str更新SQL & ",G0C334 =  " & 0
                    str更新SQL = str更新SQL & ",G0C339 =  " & wG0C339
                    str更新SQL = str更新SQL & ",G0C340 =  " & 0
                    ' Same structure again: G0C345 equals G0C343 - G0C344 - G0C347.
                    str更新SQL = str更新SQL & ",G0C342 =  " & (wtb4_G0C295 + wtb4_G0C307 + wtb4_G0C324 + wtb4_G0C336)
                    str更新SQL = str更新SQL & ",G0C343 =  " & (wtb4_G0C296 + wtb4_G0C325 + wtb4_G0C337)
                    str更新SQL = str更新SQL & ",G0C344 =  " & (wtb4_G0C297 + wtb4_G0C308 + wtb4_G0C326 + wtb4_G0C338)
                    str更新SQL = str更新SQL & ",G0C345 =  " & (wG0C298 + wG0C309 + wG0C327 + wG0C339)
                    str更新SQL = str更新SQL & ",G0C346 =  " & 0
                    str更新SQL = str更新SQL & ",G0C347 =  " & (wtb4_G0C300 + wtb4_G0C311 + wtb4_G0C329 + wtb4_G0C341)
                    str更新SQL += " where TUKI = '" & dr.Item("tb1_TUKI") & "' and TCD = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & ";"
                    _database.ExecuteSql(str更新SQL)

                    ' Unlike the other four statements, this one writes no column with a fixed 0.
                    ' Every value in its SET list is computed from the row.
                    str更新SQL = "UPDATE GETUC05_AK SET "
                    ' G0C513 to G0C528 come from the same variables that fed G0C019 to G0C024 in
                    ' GETUC0_AK. Changing their formulas changes both tables' figures together.
                    str更新SQL = str更新SQL & " G0C513 =  " & wG0C513
                    str更新SQL = str更新SQL & ",G0C518 =  " & wG0C518
                    str更新SQL = str更新SQL & ",G0C523 =  " & wG0C523
                    str更新SQL = str更新SQL & ",G0C528 =  " & wG0C528
                    ' Example: G0C531 400, G0C532 90 and G0C534 10 give G0C533 = 300.
                    str更新SQL = str更新SQL & ",G0C533 =  " & wG0C533
                    ' Computed inline. The G0C535 group is left out of G0C554 to G0C558.
                    str更新SQL = str更新SQL & ",G0C538 =  " & (wtb5_G0C536 - wtb5_G0C537 - wtb5_G0C539)
                    str更新SQL = str更新SQL & ",G0C542 =  " & wG0C542
                    str更新SQL = str更新SQL & ",G0C547 =  " & wG0C547
                    ' Also computed inline. The G0C627 group is likewise outside the totals.
                    str更新SQL = str更新SQL & ",G0C630 =  " & (wtb5_G0C628 - wtb5_G0C629 - wtb5_G0C631)
                    str更新SQL = str更新SQL & ",G0C552 =  " & wG0C552
                    ' G0C554 to G0C558 total only the groups from G0C530 onward. G0C555 has three
                    ' terms because G0C542 starts from 0, and G0C557 equals G0C555 - G0C556 -
                    ' G0C558.
                    str更新SQL = str更新SQL & ",G0C554 =  " & (wtb5_G0C530 + wtb5_G0C540 + wtb5_G0C544 + wtb5_G0C549)
                    str更新SQL = str更新SQL & ",G0C555 =  " & (wtb5_G0C531 + wtb5_G0C545 + wtb5_G0C550)
                    ' G0C556 includes G0C541 from the G0C540 group, even though G0C555 has no term
                    ' from that group.
                    str更新SQL = str更新SQL & ",G0C556 =  " & (wtb5_G0C532 + wtb5_G0C541 + wtb5_G0C546 + wtb5_G0C551)
                    str更新SQL = str更新SQL & ",G0C557 =  " & (wG0C533 + wG0C542 + wG0C547 + wG0C552)
                    str更新SQL = str更新SQL & ",G0C558 =  " & (wtb5_G0C534 + wtb5_G0C543 + wtb5_G0C548 + wtb5_G0C553)
                    str更新SQL += " where TUKI = '" & dr.Item("tb1_TUKI") & "' and TCD = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & ";"
                    ' This is the last statement for the row. After it, the loop reads the next
                    ' joined row, if any.
                    _database.ExecuteSql(str更新SQL)
                Loop
            End If
            ' Reached once the reader reports no more rows, whether or not any row was processed.
            retValue = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. A Decimal overflow in any sum also ends up here.
            Throw New Exception("GC0更41_AK " & ex.Message, ex)
        Finally
            ' dr is still Nothing when ExecuteSql2 itself threw, so it is checked before Dispose.
            If dr IsNot Nothing Then
                ' Dispose runs on both the success path and the rethrow path. The reader opened by
                ' ExecuteSql2 is therefore released before the method returns or before the
                ' wrapped exception leaves it.
                dr.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped, so retValue is True here.
        Return retValue

    End Function
End Class
