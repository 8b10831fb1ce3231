' Recomputes the derived subtotal and total columns of a monthly summary that is split across five
' tables (GETUC0, GETUC02, GETUC03, GETUC04 and GETUC05). One joined SELECT, keyed on the class's
' YearMonth, PrefectureCode and InsurerNumber, fetches the stored line items from all five tables.
' For each result row the method sums those items in memory. It then writes the sums back with
' five UPDATE statements, one per table, each addressed by that table's own PKSEQ. Every new total
' is built from values read in the same row, so the method does not depend on any earlier run of
' itself and can be re-run safely for the same month.
Imports System.Data.Odbc

Partial Public Class ClsKousin月年

#Region "国保"

#Region "国保追加項目"

    ''' <summary>
    ''' 国保総括情報を更新
    ''' </summary>
    ''' <param name="g保険者選択"></param>
    ''' <returns></returns>
    Public Function GC0更43(ByVal g保険者選択 As Integer) As Boolean
        ' Result flag: it stays False unless the whole Try block finishes. In practice the method
        ' returns True or throws, because every exception is rethrown.
        Dim fn As Boolean = False
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader before it disposes one.
        Dim objReader As OdbcDataReader = Nothing
        Dim strSql As String = ""

        ' The SELECT gives every column an alias of the form tableAlias_column, so columns with
        ' the same name from the five joined tables, such as PKSEQ, can be read separately by name
        ' below.
        strSql = "select "

#Region "明細項目"
        '明細項目
        strSql &= " tb1.PKSEQ as tb1_PKSEQ"
        ' Each table's own PKSEQ is carried along, because each UPDATE targets one table's row by
        ' its primary sequence and not by the shared month, prefecture and insurer key.
        strSql &= ",tb2.PKSEQ as tb2_PKSEQ"
        strSql &= ",tb3.PKSEQ as tb3_PKSEQ"
        strSql &= ",tb4.PKSEQ as tb4_PKSEQ"
        strSql &= ",tb5.PKSEQ as tb5_PKSEQ"

        ' The key columns are selected along with the data; the loop below reads only the amount
        ' columns and the five PKSEQ values.
        strSql &= ",tb1.NENDO as tb1_NENDO" '年度
        strSql &= ",tb1.TUKI as tb1_TUKI" '月
        strSql &= ",tb1.TCD as tb1_TCD"
        strSql &= ",tb1.HCD as tb1_HCD"
        strSql &= ",tb1.DIV as tb1_DIV"
        strSql &= ",tb1.CHKKEY as tb1_CHKKEY"

        '総括
        strSql &= ",tb1.G0C075 as tb1_G0C075"
        ' GETUC0 holds G0C075 through G0C092 plus G0C107 to G0C112. Some of these are inputs, and
        ' others (084 to 086 and 090 to 092) are the outputs overwritten by the first UPDATE.
        strSql &= ",tb1.G0C076 as tb1_G0C076"
        strSql &= ",tb1.G0C077 as tb1_G0C077"
        strSql &= ",tb1.G0C078 as tb1_G0C078"
        strSql &= ",tb1.G0C079 as tb1_G0C079"
        strSql &= ",tb1.G0C080 as tb1_G0C080"
        strSql &= ",tb1.G0C081 as tb1_G0C081"
        strSql &= ",tb1.G0C082 as tb1_G0C082"
        strSql &= ",tb1.G0C083 as tb1_G0C083"
        strSql &= ",tb1.G0C084 as tb1_G0C084"
        strSql &= ",tb1.G0C085 as tb1_G0C085"
        strSql &= ",tb1.G0C086 as tb1_G0C086"
        strSql &= ",tb1.G0C087 as tb1_G0C087"
        strSql &= ",tb1.G0C088 as tb1_G0C088"
        strSql &= ",tb1.G0C089 as tb1_G0C089"
        strSql &= ",tb1.G0C107 as tb1_G0C107"
        strSql &= ",tb1.G0C108 as tb1_G0C108"
        strSql &= ",tb1.G0C109 as tb1_G0C109"
        strSql &= ",tb1.G0C110 as tb1_G0C110"
        strSql &= ",tb1.G0C111 as tb1_G0C111"
        strSql &= ",tb1.G0C112 as tb1_G0C112"
        strSql &= ",tb1.G0C090 as tb1_G0C090"
        strSql &= ",tb1.G0C091 as tb1_G0C091"
        strSql &= ",tb1.G0C092 as tb1_G0C092"

        'その他
        strSql &= ",tb1.G0C113 as tb1_G0C113"
        ' G0C113 through G0C139 are fetched here, but the first UPDATE overwrites them with zero
        ' regardless of what they hold.
        strSql &= ",tb1.G0C114 as tb1_G0C114"
        strSql &= ",tb1.G0C115 as tb1_G0C115"
        strSql &= ",tb1.G0C116 as tb1_G0C116"
        strSql &= ",tb1.G0C117 as tb1_G0C117"
        strSql &= ",tb1.G0C118 as tb1_G0C118"
        strSql &= ",tb1.G0C119 as tb1_G0C119"
        strSql &= ",tb1.G0C120 as tb1_G0C120"
        strSql &= ",tb1.G0C121 as tb1_G0C121"
        strSql &= ",tb1.G0C122 as tb1_G0C122"
        strSql &= ",tb1.G0C123 as tb1_G0C123"
        strSql &= ",tb1.G0C124 as tb1_G0C124"
        strSql &= ",tb1.G0C125 as tb1_G0C125"
        strSql &= ",tb1.G0C126 as tb1_G0C126"
        strSql &= ",tb1.G0C127 as tb1_G0C127"
        strSql &= ",tb1.G0C128 as tb1_G0C128"
        strSql &= ",tb1.G0C129 as tb1_G0C129"
        strSql &= ",tb1.G0C130 as tb1_G0C130"
        strSql &= ",tb1.G0C131 as tb1_G0C131"
        strSql &= ",tb1.G0C132 as tb1_G0C132"
        strSql &= ",tb1.G0C133 as tb1_G0C133"
        strSql &= ",tb1.G0C134 as tb1_G0C134"
        strSql &= ",tb1.G0C135 as tb1_G0C135"
        strSql &= ",tb1.G0C136 as tb1_G0C136"
        strSql &= ",tb1.G0C137 as tb1_G0C137"
        strSql &= ",tb1.G0C138 as tb1_G0C138"
        strSql &= ",tb1.G0C139 as tb1_G0C139"

        '【国保総括調整保険者】
        strSql &= ",tb2.G0C438 as tb2_G0C438"
        ' GETUC02, GETUC03, GETUC04 and GETUC05 each carry a block of 24 columns with the same
        ' internal layout. Offsets 0 to 8 are three groups of three items, 9 to 11 are their
        ' subtotals, and the last three are the grand totals, so the same formulas repeat with
        ' shifted column numbers.
        strSql &= ",tb2.G0C439 as tb2_G0C439"
        strSql &= ",tb2.G0C440 as tb2_G0C440"
        strSql &= ",tb2.G0C441 as tb2_G0C441"
        strSql &= ",tb2.G0C442 as tb2_G0C442"
        strSql &= ",tb2.G0C443 as tb2_G0C443"
        strSql &= ",tb2.G0C444 as tb2_G0C444"
        strSql &= ",tb2.G0C445 as tb2_G0C445"
        strSql &= ",tb2.G0C446 as tb2_G0C446"
        strSql &= ",tb2.G0C447 as tb2_G0C447"
        strSql &= ",tb2.G0C448 as tb2_G0C448"
        strSql &= ",tb2.G0C449 as tb2_G0C449"
        strSql &= ",tb2.G0C450 as tb2_G0C450"
        strSql &= ",tb2.G0C451 as tb2_G0C451"
        strSql &= ",tb2.G0C452 as tb2_G0C452"
        strSql &= ",tb2.G0C453 as tb2_G0C453"
        strSql &= ",tb2.G0C454 as tb2_G0C454"
        strSql &= ",tb2.G0C455 as tb2_G0C455"
        strSql &= ",tb2.G0C456 as tb2_G0C456"
        strSql &= ",tb2.G0C457 as tb2_G0C457"
        strSql &= ",tb2.G0C458 as tb2_G0C458"
        strSql &= ",tb2.G0C459 as tb2_G0C459"
        strSql &= ",tb2.G0C460 as tb2_G0C460"
        strSql &= ",tb2.G0C461 as tb2_G0C461"

        '【国保総括保険(世帯)】
        strSql &= ",tb3.G0C462 as tb3_G0C462"
        ' Same layout as the GETUC02 block: G0C471 to G0C473 and G0C483 to G0C485 are the outputs,
        ' and the rest are inputs or carried unchanged.
        strSql &= ",tb3.G0C463 as tb3_G0C463"
        strSql &= ",tb3.G0C464 as tb3_G0C464"
        strSql &= ",tb3.G0C465 as tb3_G0C465"
        strSql &= ",tb3.G0C466 as tb3_G0C466"
        strSql &= ",tb3.G0C467 as tb3_G0C467"
        strSql &= ",tb3.G0C468 as tb3_G0C468"
        strSql &= ",tb3.G0C469 as tb3_G0C469"
        strSql &= ",tb3.G0C470 as tb3_G0C470"
        strSql &= ",tb3.G0C471 as tb3_G0C471"
        strSql &= ",tb3.G0C472 as tb3_G0C472"
        strSql &= ",tb3.G0C473 as tb3_G0C473"
        strSql &= ",tb3.G0C474 as tb3_G0C474"
        strSql &= ",tb3.G0C475 as tb3_G0C475"
        strSql &= ",tb3.G0C476 as tb3_G0C476"
        strSql &= ",tb3.G0C477 as tb3_G0C477"
        strSql &= ",tb3.G0C478 as tb3_G0C478"
        strSql &= ",tb3.G0C479 as tb3_G0C479"
        strSql &= ",tb3.G0C480 as tb3_G0C480"
        strSql &= ",tb3.G0C481 as tb3_G0C481"
        strSql &= ",tb3.G0C482 as tb3_G0C482"
        strSql &= ",tb3.G0C483 as tb3_G0C483"
        strSql &= ",tb3.G0C484 as tb3_G0C484"
        strSql &= ",tb3.G0C485 as tb3_G0C485"

        '【国保総括国保(被保険者)】
        strSql &= ",tb4.G0C486 as tb4_G0C486"
        ' Same layout again: G0C495 to G0C497 and G0C507 to G0C509 are recomputed below.
        strSql &= ",tb4.G0C487 as tb4_G0C487"
        strSql &= ",tb4.G0C488 as tb4_G0C488"
        strSql &= ",tb4.G0C489 as tb4_G0C489"
        strSql &= ",tb4.G0C490 as tb4_G0C490"
        strSql &= ",tb4.G0C491 as tb4_G0C491"
        strSql &= ",tb4.G0C492 as tb4_G0C492"
        strSql &= ",tb4.G0C493 as tb4_G0C493"
        strSql &= ",tb4.G0C494 as tb4_G0C494"
        strSql &= ",tb4.G0C495 as tb4_G0C495"
        strSql &= ",tb4.G0C496 as tb4_G0C496"
        strSql &= ",tb4.G0C497 as tb4_G0C497"
        strSql &= ",tb4.G0C498 as tb4_G0C498"
        strSql &= ",tb4.G0C499 as tb4_G0C499"
        strSql &= ",tb4.G0C500 as tb4_G0C500"
        strSql &= ",tb4.G0C501 as tb4_G0C501"
        strSql &= ",tb4.G0C502 as tb4_G0C502"
        strSql &= ",tb4.G0C503 as tb4_G0C503"
        strSql &= ",tb4.G0C504 as tb4_G0C504"
        strSql &= ",tb4.G0C505 as tb4_G0C505"
        strSql &= ",tb4.G0C506 as tb4_G0C506"
        strSql &= ",tb4.G0C507 as tb4_G0C507"
        strSql &= ",tb4.G0C508 as tb4_G0C508"
        strSql &= ",tb4.G0C509 as tb4_G0C509"

        '【国保総括合計】
        strSql &= ",tb5.G0C603 as tb5_G0C603"
        ' Same layout again: G0C612 to G0C614 and G0C624 to G0C626 are recomputed below.
        strSql &= ",tb5.G0C604 as tb5_G0C604"
        strSql &= ",tb5.G0C605 as tb5_G0C605"
        strSql &= ",tb5.G0C606 as tb5_G0C606"
        strSql &= ",tb5.G0C607 as tb5_G0C607"
        strSql &= ",tb5.G0C608 as tb5_G0C608"
        strSql &= ",tb5.G0C609 as tb5_G0C609"
        strSql &= ",tb5.G0C610 as tb5_G0C610"
        strSql &= ",tb5.G0C611 as tb5_G0C611"
        strSql &= ",tb5.G0C612 as tb5_G0C612"
        strSql &= ",tb5.G0C613 as tb5_G0C613"
        strSql &= ",tb5.G0C614 as tb5_G0C614"
        strSql &= ",tb5.G0C615 as tb5_G0C615"
        strSql &= ",tb5.G0C616 as tb5_G0C616"
        strSql &= ",tb5.G0C617 as tb5_G0C617"
        strSql &= ",tb5.G0C618 as tb5_G0C618"
        strSql &= ",tb5.G0C619 as tb5_G0C619"
        strSql &= ",tb5.G0C620 as tb5_G0C620"
        strSql &= ",tb5.G0C621 as tb5_G0C621"
        strSql &= ",tb5.G0C622 as tb5_G0C622"
        strSql &= ",tb5.G0C623 as tb5_G0C623"
        strSql &= ",tb5.G0C624 as tb5_G0C624"
        strSql &= ",tb5.G0C625 as tb5_G0C625"
        strSql &= ",tb5.G0C626 as tb5_G0C626"

#End Region

        ' GETUC0 drives the query; the four other tables are attached to it by month, prefecture
        ' code and insurer code.
        strSql &= " from GETUC0 as tb1"
        ' These are inner joins, so if any one of the four child tables lacks a row with the same
        ' TUKI, TCD and HCD, the query returns nothing and no table is updated. If a child table
        ' has several matching rows, each combination becomes its own result row and the same
        ' GETUC0 row is updated once per combination.
        strSql &= " inner join GETUC02 as tb2 on tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        strSql &= " inner join GETUC03 as tb3 on tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        strSql &= " inner join GETUC04 as tb4 on tb1.TUKI =  tb4.TUKI and tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD"
        strSql &= " inner join GETUC05 as tb5 on tb1.TUKI =  tb5.TUKI and tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD"
        ' YearMonth is compared as a quoted string, and any single quotes in it are doubled so
        ' they stay inside the literal. PrefectureCode and InsurerNumber are inserted without
        ' quotes, so they are matched as numbers.
        strSql &= " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try

            ' ExecuteSql2 belongs to the class's _database member and returns the open reader that
            ' is iterated below. Any failure from it is caught and rewrapped by the Catch block.
            objReader = _database.ExecuteSql2(strSql)

            ' When no row matches, the method skips the loop and still returns True, leaving all
            ' five tables unchanged.
            If objReader.HasRows Then

                'Read
                While objReader.Read()
                    '総括
                    Dim p_G0C075 As Decimal = objReader("tb1_G0C075")
                    ' Each value is assigned to a Decimal by implicit conversion of the reader's
                    ' Object value. A NULL in any of these columns arrives as DBNull, which cannot
                    ' convert to Decimal, so the conversion throws and aborts the whole method
                    ' through the Catch block.
                    Dim p_G0C076 As Decimal = objReader("tb1_G0C076")
                    Dim p_G0C077 As Decimal = objReader("tb1_G0C077")
                    Dim p_G0C078 As Decimal = objReader("tb1_G0C078")
                    Dim p_G0C079 As Decimal = objReader("tb1_G0C079")
                    Dim p_G0C080 As Decimal = objReader("tb1_G0C080")
                    Dim p_G0C081 As Decimal = objReader("tb1_G0C081")
                    Dim p_G0C082 As Decimal = objReader("tb1_G0C082")
                    Dim p_G0C083 As Decimal = objReader("tb1_G0C083")
                    Dim p_G0C087 As Decimal = objReader("tb1_G0C087")
                    Dim p_G0C089 As Decimal = objReader("tb1_G0C089")
                    Dim p_G0C109 As Decimal = objReader("tb1_G0C109")
                    Dim p_G0C110 As Decimal = objReader("tb1_G0C110")
                    Dim p_G0C111 As Decimal = objReader("tb1_G0C111")
                    Dim p_G0C112 As Decimal = objReader("tb1_G0C112")
                    '【国保総括合計】
                    Dim p_G0C603 As Decimal = objReader("tb5_G0C603")
                    ' Only the GETUC05 columns that feed the formulas below are read. The output
                    ' columns are not read, because they are replaced rather than adjusted.
                    Dim p_G0C604 As Decimal = objReader("tb5_G0C604")
                    Dim p_G0C605 As Decimal = objReader("tb5_G0C605")
                    Dim p_G0C606 As Decimal = objReader("tb5_G0C606")
                    Dim p_G0C607 As Decimal = objReader("tb5_G0C607")
                    Dim p_G0C608 As Decimal = objReader("tb5_G0C608")
                    Dim p_G0C609 As Decimal = objReader("tb5_G0C609")
                    Dim p_G0C610 As Decimal = objReader("tb5_G0C610")
                    Dim p_G0C611 As Decimal = objReader("tb5_G0C611")
                    Dim p_G0C615 As Decimal = objReader("tb5_G0C615")
                    Dim p_G0C617 As Decimal = objReader("tb5_G0C617")
                    Dim p_G0C620 As Decimal = objReader("tb5_G0C620")
                    Dim p_G0C621 As Decimal = objReader("tb5_G0C621")
                    Dim p_G0C622 As Decimal = objReader("tb5_G0C622")
                    Dim p_G0C623 As Decimal = objReader("tb5_G0C623")
                    '【国保総括調整保険者】
                    Dim p_G0C438 As Decimal = objReader("tb2_G0C438")
                    ' The GETUC02 inputs mirror the GETUC0 positions: 438 to 446 correspond to 075
                    ' to 083, and 450, 452 and 455 to 458 correspond to 087, 089 and 109 to 112.
                    Dim p_G0C439 As Decimal = objReader("tb2_G0C439")
                    Dim p_G0C440 As Decimal = objReader("tb2_G0C440")
                    Dim p_G0C441 As Decimal = objReader("tb2_G0C441")
                    Dim p_G0C442 As Decimal = objReader("tb2_G0C442")
                    Dim p_G0C443 As Decimal = objReader("tb2_G0C443")
                    Dim p_G0C444 As Decimal = objReader("tb2_G0C444")
                    Dim p_G0C445 As Decimal = objReader("tb2_G0C445")
                    Dim p_G0C446 As Decimal = objReader("tb2_G0C446")
                    Dim p_G0C450 As Decimal = objReader("tb2_G0C450")
                    Dim p_G0C452 As Decimal = objReader("tb2_G0C452")
                    Dim p_G0C455 As Decimal = objReader("tb2_G0C455")
                    Dim p_G0C456 As Decimal = objReader("tb2_G0C456")
                    Dim p_G0C457 As Decimal = objReader("tb2_G0C457")
                    Dim p_G0C458 As Decimal = objReader("tb2_G0C458")
                    '【国保総括保険(世帯)】
                    Dim p_G0C462 As Decimal = objReader("tb3_G0C462")
                    ' The GETUC03 inputs follow the same positional mapping, starting from 462.
                    Dim p_G0C463 As Decimal = objReader("tb3_G0C463")
                    Dim p_G0C464 As Decimal = objReader("tb3_G0C464")
                    Dim p_G0C465 As Decimal = objReader("tb3_G0C465")
                    Dim p_G0C466 As Decimal = objReader("tb3_G0C466")
                    Dim p_G0C467 As Decimal = objReader("tb3_G0C467")
                    Dim p_G0C468 As Decimal = objReader("tb3_G0C468")
                    Dim p_G0C469 As Decimal = objReader("tb3_G0C469")
                    Dim p_G0C470 As Decimal = objReader("tb3_G0C470")
                    Dim p_G0C474 As Decimal = objReader("tb3_G0C474")
                    Dim p_G0C476 As Decimal = objReader("tb3_G0C476")
                    Dim p_G0C479 As Decimal = objReader("tb3_G0C479")
                    Dim p_G0C480 As Decimal = objReader("tb3_G0C480")
                    Dim p_G0C481 As Decimal = objReader("tb3_G0C481")
                    Dim p_G0C482 As Decimal = objReader("tb3_G0C482")
                    '【国保総括国保(被保険者)】
                    Dim p_G0C486 As Decimal = objReader("tb4_G0C486")
                    ' The GETUC04 inputs follow the same positional mapping, starting from 486.
                    Dim p_G0C487 As Decimal = objReader("tb4_G0C487")
                    Dim p_G0C488 As Decimal = objReader("tb4_G0C488")
                    Dim p_G0C489 As Decimal = objReader("tb4_G0C489")
                    Dim p_G0C490 As Decimal = objReader("tb4_G0C490")
                    Dim p_G0C491 As Decimal = objReader("tb4_G0C491")
                    Dim p_G0C492 As Decimal = objReader("tb4_G0C492")
                    Dim p_G0C493 As Decimal = objReader("tb4_G0C493")
                    Dim p_G0C494 As Decimal = objReader("tb4_G0C494")
                    Dim p_G0C498 As Decimal = objReader("tb4_G0C498")
                    Dim p_G0C500 As Decimal = objReader("tb4_G0C500")
                    Dim p_G0C503 As Decimal = objReader("tb4_G0C503")
                    Dim p_G0C504 As Decimal = objReader("tb4_G0C504")
                    Dim p_G0C505 As Decimal = objReader("tb4_G0C505")
                    Dim p_G0C506 As Decimal = objReader("tb4_G0C506")

                    '総括
                    Dim p_G0C084 As Decimal = p_G0C075 + p_G0C078 + p_G0C081
                    ' The three subtotals each add the items that lie three columns apart. G0C084
                    ' takes 075, 078 and 081; this line takes 076, 079 and 082; the next line
                    ' takes 077, 080 and 083.
                    Dim p_G0C085 As Decimal = p_G0C076 + p_G0C079 + p_G0C082
                    Dim p_G0C086 As Decimal = p_G0C077 + p_G0C080 + p_G0C083
                    ' The three grand totals must come after the subtotals because they consume
                    ' the fresh values of 084, 085 and 086. For example, with 075=100, 078=20 and
                    ' 081=5, G0C084=125; then with 087=10 and 110=3, G0C090=138. The three totals
                    ' add different numbers of terms: this one adds three, the next adds two, and
                    ' the one after adds four.
                    Dim p_G0C090 As Decimal = p_G0C084 + p_G0C087 + p_G0C110
                    Dim p_G0C091 As Decimal = p_G0C085 + p_G0C111
                    Dim p_G0C092 As Decimal = p_G0C086 + p_G0C089 + p_G0C109 + p_G0C112

                    '【国保総括調整保険者】
                    Dim p_G0C447 As Decimal = p_G0C438 + p_G0C441 + p_G0C444
                    ' In GETUC02 the formulas keep the same shape as in GETUC0. Subtotals 447 to
                    ' 449 add the three-apart items, and the totals 459 to 461 add the subtotals
                    ' to 450 and 456, to 457 alone, and to 452, 455 and 458 respectively.
                    Dim p_G0C448 As Decimal = p_G0C439 + p_G0C442 + p_G0C445
                    Dim p_G0C449 As Decimal = p_G0C440 + p_G0C443 + p_G0C446
                    Dim p_G0C459 As Decimal = p_G0C447 + p_G0C450 + p_G0C456
                    Dim p_G0C460 As Decimal = p_G0C448 + p_G0C457
                    Dim p_G0C461 As Decimal = p_G0C449 + p_G0C452 + p_G0C455 + p_G0C458
                    '【国保総括保険(世帯)】
                    Dim p_G0C471 As Decimal = p_G0C462 + p_G0C465 + p_G0C468
                    Dim p_G0C472 As Decimal = p_G0C463 + p_G0C466 + p_G0C469
                    Dim p_G0C473 As Decimal = p_G0C464 + p_G0C467 + p_G0C470
                    Dim p_G0C483 As Decimal = p_G0C471 + p_G0C474 + p_G0C480
                    Dim p_G0C484 As Decimal = p_G0C472 + p_G0C481
                    Dim p_G0C485 As Decimal = p_G0C473 + p_G0C476 + p_G0C479 + p_G0C482
                    '【国保総括国保(被保険者)】
                    Dim p_G0C495 As Decimal = p_G0C486 + p_G0C489 + p_G0C492
                    Dim p_G0C496 As Decimal = p_G0C487 + p_G0C490 + p_G0C493
                    Dim p_G0C497 As Decimal = p_G0C488 + p_G0C491 + p_G0C494
                    Dim p_G0C507 As Decimal = p_G0C495 + p_G0C498 + p_G0C504
                    Dim p_G0C508 As Decimal = p_G0C496 + p_G0C505
                    Dim p_G0C509 As Decimal = p_G0C497 + p_G0C500 + p_G0C503 + p_G0C506
                    '【国保総括合計】
                    Dim p_G0C612 As Decimal = p_G0C603 + p_G0C606 + p_G0C609
                    Dim p_G0C613 As Decimal = p_G0C604 + p_G0C607 + p_G0C610
                    Dim p_G0C614 As Decimal = p_G0C605 + p_G0C608 + p_G0C611
                    Dim p_G0C624 As Decimal = p_G0C612 + p_G0C615 + p_G0C621
                    Dim p_G0C625 As Decimal = p_G0C613 + p_G0C622
                    Dim p_G0C626 As Decimal = p_G0C614 + p_G0C617 + p_G0C620 + p_G0C623

                    '総括
                    strSql = "UPDATE GETUC0 SET "
                    ' Each Decimal is appended as a numeric literal; the column names are unquoted
                    ' and the values are not parameterised. Only the six recomputed GETUC0 columns
                    ' and the zeroed block change.
                    strSql &= " G0C084 =  " & p_G0C084
                    strSql &= ",G0C085 =  " & p_G0C085
                    strSql &= ",G0C086 =  " & p_G0C086
                    strSql &= ",G0C090 =  " & p_G0C090
                    strSql &= ",G0C091 =  " & p_G0C091
                    strSql &= ",G0C092 =  " & p_G0C092

                    'その他
                    strSql &= ",G0C113 =  " & 0
                    ' Every column from G0C113 to G0C139 is reset to 0 on every run, so any values
                    ' stored there do not survive this method.
                    strSql &= ",G0C114 =  " & 0
                    strSql &= ",G0C115 =  " & 0
                    strSql &= ",G0C116 =  " & 0
                    strSql &= ",G0C117 =  " & 0
                    strSql &= ",G0C118 =  " & 0
                    strSql &= ",G0C119 =  " & 0
                    strSql &= ",G0C120 =  " & 0
                    strSql &= ",G0C121 =  " & 0
                    strSql &= ",G0C122 =  " & 0
                    strSql &= ",G0C123 =  " & 0
                    strSql &= ",G0C124 =  " & 0
                    strSql &= ",G0C125 =  " & 0
                    strSql &= ",G0C126 =  " & 0
                    strSql &= ",G0C127 =  " & 0
                    strSql &= ",G0C128 =  " & 0
                    strSql &= ",G0C129 =  " & 0
                    strSql &= ",G0C130 =  " & 0
                    strSql &= ",G0C131 =  " & 0
                    strSql &= ",G0C132 =  " & 0
                    strSql &= ",G0C133 =  " & 0
                    strSql &= ",G0C134 =  " & 0
                    strSql &= ",G0C135 =  " & 0
                    strSql &= ",G0C136 =  " & 0
                    strSql &= ",G0C137 =  " & 0
                    strSql &= ",G0C138 =  " & 0
                    strSql &= ",G0C139 =  " & 0
                    ' The target row is the GETUC0 row returned in this result row, identified by
                    ' its PKSEQ rather than by the month, prefecture and insurer key.
                    strSql &= " where PKSEQ = " & objReader("tb1_PKSEQ") & ";"
                    ' The UPDATEs run one at a time in table order (GETUC0, GETUC02, GETUC03,
                    ' GETUC04, GETUC05). An exception in one stops the later ones for this row and
                    ' for all remaining rows.
                    _database.ExecuteSql(strSql)

                    '【国保総括調整保険者】
                    strSql = "UPDATE GETUC02 SET "
                    ' The GETUC02 write has the same structure as the GETUC0 write but without the
                    ' zeroing block; only the six derived columns are set.
                    strSql &= " G0C447 =  " & p_G0C447
                    strSql &= ",G0C448 =  " & p_G0C448
                    strSql &= ",G0C449 =  " & p_G0C449
                    strSql &= ",G0C459 =  " & p_G0C459
                    strSql &= ",G0C460 =  " & p_G0C460
                    strSql &= ",G0C461 =  " & p_G0C461
                    ' This uses GETUC02's own PKSEQ, taken from its aliased column, so that it is
                    ' not confused with GETUC0's PKSEQ.
                    strSql &= " where PKSEQ = " & objReader("tb2_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)

                    '【国保総括保険(世帯)】
                    strSql = "UPDATE GETUC03 SET "
                    strSql &= " G0C471 =  " & p_G0C471
                    strSql &= ",G0C472 =  " & p_G0C472
                    strSql &= ",G0C473 =  " & p_G0C473
                    strSql &= ",G0C483 =  " & p_G0C483
                    strSql &= ",G0C484 =  " & p_G0C484
                    strSql &= ",G0C485 =  " & p_G0C485
                    strSql &= " where PKSEQ = " & objReader("tb3_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)

                    '【国保総括国保(被保険者)】
                    strSql = "UPDATE GETUC04 SET "
                    strSql &= " G0C495 =  " & p_G0C495
                    strSql &= ",G0C496 =  " & p_G0C496
                    strSql &= ",G0C497 =  " & p_G0C497
                    strSql &= ",G0C507 =  " & p_G0C507
                    strSql &= ",G0C508 =  " & p_G0C508
                    strSql &= ",G0C509 =  " & p_G0C509
                    strSql &= " where PKSEQ = " & objReader("tb4_PKSEQ") & ";"
                    _database.ExecuteSql(strSql)

                    '【国保総括合計】
                    strSql = "UPDATE GETUC05 SET "
                    strSql &= " G0C612 =  " & p_G0C612
                    strSql &= ",G0C613 =  " & p_G0C613
                    strSql &= ",G0C614 =  " & p_G0C614
                    strSql &= ",G0C624 =  " & p_G0C624
                    strSql &= ",G0C625 =  " & p_G0C625
                    strSql &= ",G0C626 =  " & p_G0C626
                    ' This uses GETUC05's own PKSEQ. As with the other four tables, the row is
                    ' chosen by the key captured in the SELECT, not re-queried.
                    strSql &= " where PKSEQ = " & objReader("tb5_PKSEQ") & ";"
                    ' This is the last of the five writes for the current result row. The loop
                    ' then advances the reader and repeats the whole read, compute and write cycle
                    ' for the next row.
                    _database.ExecuteSql(strSql)

                End While
            End If

            '完了処理
            fn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed with
            ' the method name so the caller can see where in the update sequence it arose.
            Throw New Exception("GC0更43 " & ex.Message, ex)
        Finally
            ' This runs on success and on failure alike, so the reader is disposed even when an
            ' UPDATE throws part way through the loop.
            If objReader IsNot Nothing Then
                objReader.Dispose()
            End If
        End Try

        ' Reached only on the success path; the Catch block always throws, so a False result is
        ' never actually returned to the caller.
        Return fn
    End Function

#End Region

#End Region

End Class
