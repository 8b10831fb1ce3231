' Recalculates derived subtotal and total columns for one month, prefecture code and insurer
' number across five linked tables: GETUC0_AK and GETUC02_AK through GETUC05_AK. A single joined
' SELECT fetches the key and amount columns for the matching rows. For each returned row, the
' method sums three groups of three columns per table, then adds further columns to form three
' totals. It writes the results back with one UPDATE per table, in a fixed order. GETUC0_AK also
' has G0C113 through G0C139 reset to zero. Option Strict Off is relied on so that reader values
' convert implicitly to Decimal and Decimals can be concatenated directly into SQL text.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Filters on the instance members YearMonth, PrefectureCode and InsurerNumber, which must be
    ''' set before calling. The method returns True when the query and all updates finish; any
    ''' failure surfaces as an exception rather than as a False result.
    ''' </summary>
    Public Function GC0更43_AK(ByVal g保険者選択 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 throws before assigning it.
        Dim wkOdrRd As OdbcDataReader = Nothing
        ' Becomes True only after the whole loop completes; since the Catch always rethrows, a
        ' False value never reaches the caller.
        Dim rtn As Boolean = False
        Dim sql As String = ""

        ' Reused for the five UPDATE statements issued per row; each statement rebuilds it from
        ' scratch, starting with the UPDATE keyword.
        Dim upSQL As String = ""


        ' Every column is aliased with its table prefix (tb1_, tb2_, and so on) because the reader
        ' lookups below use those aliases. Renaming an alias here without changing the matching
        ' lookup makes the indexer fail at run time. Several selected columns are never read by
        ' the loop.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.G0C075 as tb1_G0C075"
        sql = sql & ",tb1.G0C076 as tb1_G0C076"
        sql = sql & ",tb1.G0C077 as tb1_G0C077"
        sql = sql & ",tb1.G0C078 as tb1_G0C078"
        sql = sql & ",tb1.G0C079 as tb1_G0C079"
        sql = sql & ",tb1.G0C080 as tb1_G0C080"
        sql = sql & ",tb1.G0C081 as tb1_G0C081"
        sql = sql & ",tb1.G0C082 as tb1_G0C082"
        sql = sql & ",tb1.G0C083 as tb1_G0C083"
        sql = sql & ",tb1.G0C084 as tb1_G0C084"
        sql = sql & ",tb1.G0C085 as tb1_G0C085"
        sql = sql & ",tb1.G0C086 as tb1_G0C086"
        sql = sql & ",tb1.G0C087 as tb1_G0C087"
        sql = sql & ",tb1.G0C088 as tb1_G0C088"
        sql = sql & ",tb1.G0C089 as tb1_G0C089"
        sql = sql & ",tb1.G0C107 as tb1_G0C107"
        sql = sql & ",tb1.G0C108 as tb1_G0C108"
        sql = sql & ",tb1.G0C109 as tb1_G0C109"
        sql = sql & ",tb1.G0C110 as tb1_G0C110"
        sql = sql & ",tb1.G0C111 as tb1_G0C111"
        sql = sql & ",tb1.G0C112 as tb1_G0C112"
        sql = sql & ",tb1.G0C090 as tb1_G0C090"
        sql = sql & ",tb1.G0C091 as tb1_G0C091"
        sql = sql & ",tb1.G0C092 as tb1_G0C092"
        sql = sql & ",tb1.G0C113 as tb1_G0C113"
        sql = sql & ",tb1.G0C114 as tb1_G0C114"
        sql = sql & ",tb1.G0C115 as tb1_G0C115"
        sql = sql & ",tb1.G0C116 as tb1_G0C116"
        sql = sql & ",tb1.G0C117 as tb1_G0C117"
        sql = sql & ",tb1.G0C118 as tb1_G0C118"
        sql = sql & ",tb1.G0C119 as tb1_G0C119"
        sql = sql & ",tb1.G0C120 as tb1_G0C120"
        sql = sql & ",tb1.G0C121 as tb1_G0C121"
        sql = sql & ",tb1.G0C122 as tb1_G0C122"
        sql = sql & ",tb1.G0C123 as tb1_G0C123"
        sql = sql & ",tb1.G0C124 as tb1_G0C124"
        sql = sql & ",tb1.G0C125 as tb1_G0C125"
        sql = sql & ",tb1.G0C126 as tb1_G0C126"
        sql = sql & ",tb1.G0C127 as tb1_G0C127"
        sql = sql & ",tb1.G0C128 as tb1_G0C128"
        sql = sql & ",tb1.G0C129 as tb1_G0C129"
        sql = sql & ",tb1.G0C130 as tb1_G0C130"
        sql = sql & ",tb1.G0C131 as tb1_G0C131"
        sql = sql & ",tb1.G0C132 as tb1_G0C132"
        sql = sql & ",tb1.G0C133 as tb1_G0C133"
        sql = sql & ",tb1.G0C134 as tb1_G0C134"
        sql = sql & ",tb1.G0C135 as tb1_G0C135"
        sql = sql & ",tb1.G0C136 as tb1_G0C136"
        sql = sql & ",tb1.G0C137 as tb1_G0C137"
        sql = sql & ",tb1.G0C138 as tb1_G0C138"
        sql = sql & ",tb1.G0C139 as tb1_G0C139"
        ' tb2 through tb5 each contribute a consecutive block of 24 columns: 438–461, 462–485,
        ' 486–509 and 603–626. Within each block, the first nine are inputs, the next three are
        ' subtotals, and the last three are totals.
        sql = sql & ",tb2.G0C438 as tb2_G0C438"
        sql = sql & ",tb2.G0C439 as tb2_G0C439"
        sql = sql & ",tb2.G0C440 as tb2_G0C440"
        sql = sql & ",tb2.G0C441 as tb2_G0C441"
        sql = sql & ",tb2.G0C442 as tb2_G0C442"
        sql = sql & ",tb2.G0C443 as tb2_G0C443"
        sql = sql & ",tb2.G0C444 as tb2_G0C444"
        sql = sql & ",tb2.G0C445 as tb2_G0C445"
        sql = sql & ",tb2.G0C446 as tb2_G0C446"
        sql = sql & ",tb2.G0C447 as tb2_G0C447"
        sql = sql & ",tb2.G0C448 as tb2_G0C448"
        sql = sql & ",tb2.G0C449 as tb2_G0C449"
        sql = sql & ",tb2.G0C450 as tb2_G0C450"
        sql = sql & ",tb2.G0C451 as tb2_G0C451"
        sql = sql & ",tb2.G0C452 as tb2_G0C452"
        sql = sql & ",tb2.G0C453 as tb2_G0C453"
        sql = sql & ",tb2.G0C454 as tb2_G0C454"
        sql = sql & ",tb2.G0C455 as tb2_G0C455"
        sql = sql & ",tb2.G0C456 as tb2_G0C456"
        sql = sql & ",tb2.G0C457 as tb2_G0C457"
        sql = sql & ",tb2.G0C458 as tb2_G0C458"
        sql = sql & ",tb2.G0C459 as tb2_G0C459"
        sql = sql & ",tb2.G0C460 as tb2_G0C460"
        sql = sql & ",tb2.G0C461 as tb2_G0C461"
        sql = sql & ",tb3.G0C462 as tb3_G0C462"
        sql = sql & ",tb3.G0C463 as tb3_G0C463"
        sql = sql & ",tb3.G0C464 as tb3_G0C464"
        sql = sql & ",tb3.G0C465 as tb3_G0C465"
        sql = sql & ",tb3.G0C466 as tb3_G0C466"
        sql = sql & ",tb3.G0C467 as tb3_G0C467"
        sql = sql & ",tb3.G0C468 as tb3_G0C468"
        sql = sql & ",tb3.G0C469 as tb3_G0C469"
        sql = sql & ",tb3.G0C470 as tb3_G0C470"
        sql = sql & ",tb3.G0C471 as tb3_G0C471"
        sql = sql & ",tb3.G0C472 as tb3_G0C472"
        sql = sql & ",tb3.G0C473 as tb3_G0C473"
        sql = sql & ",tb3.G0C474 as tb3_G0C474"
        sql = sql & ",tb3.G0C475 as tb3_G0C475"
        sql = sql & ",tb3.G0C476 as tb3_G0C476"
        sql = sql & ",tb3.G0C477 as tb3_G0C477"
        sql = sql & ",tb3.G0C478 as tb3_G0C478"
        sql = sql & ",tb3.G0C479 as tb3_G0C479"
        sql = sql & ",tb3.G0C480 as tb3_G0C480"
        sql = sql & ",tb3.G0C481 as tb3_G0C481"
        sql = sql & ",tb3.G0C482 as tb3_G0C482"
        sql = sql & ",tb3.G0C483 as tb3_G0C483"
        sql = sql & ",tb3.G0C484 as tb3_G0C484"
        sql = sql & ",tb3.G0C485 as tb3_G0C485"
        sql = sql & ",tb4.G0C486 as tb4_G0C486"
        sql = sql & ",tb4.G0C487 as tb4_G0C487"
        sql = sql & ",tb4.G0C488 as tb4_G0C488"
        sql = sql & ",tb4.G0C489 as tb4_G0C489"
        sql = sql & ",tb4.G0C490 as tb4_G0C490"
        sql = sql & ",tb4.G0C491 as tb4_G0C491"
        sql = sql & ",tb4.G0C492 as tb4_G0C492"
        sql = sql & ",tb4.G0C493 as tb4_G0C493"
        sql = sql & ",tb4.G0C494 as tb4_G0C494"
        sql = sql & ",tb4.G0C495 as tb4_G0C495"
        sql = sql & ",tb4.G0C496 as tb4_G0C496"
        sql = sql & ",tb4.G0C497 as tb4_G0C497"
        sql = sql & ",tb4.G0C498 as tb4_G0C498"
        sql = sql & ",tb4.G0C499 as tb4_G0C499"
        sql = sql & ",tb4.G0C500 as tb4_G0C500"
        sql = sql & ",tb4.G0C501 as tb4_G0C501"
        sql = sql & ",tb4.G0C502 as tb4_G0C502"
        sql = sql & ",tb4.G0C503 as tb4_G0C503"
        sql = sql & ",tb4.G0C504 as tb4_G0C504"
        sql = sql & ",tb4.G0C505 as tb4_G0C505"
        sql = sql & ",tb4.G0C506 as tb4_G0C506"
        sql = sql & ",tb4.G0C507 as tb4_G0C507"
        sql = sql & ",tb4.G0C508 as tb4_G0C508"
        sql = sql & ",tb4.G0C509 as tb4_G0C509"
        sql = sql & ",tb5.G0C603 as tb5_G0C603"
        sql = sql & ",tb5.G0C604 as tb5_G0C604"
        sql = sql & ",tb5.G0C605 as tb5_G0C605"
        sql = sql & ",tb5.G0C606 as tb5_G0C606"
        sql = sql & ",tb5.G0C607 as tb5_G0C607"
        sql = sql & ",tb5.G0C608 as tb5_G0C608"
        sql = sql & ",tb5.G0C609 as tb5_G0C609"
        sql = sql & ",tb5.G0C610 as tb5_G0C610"
        sql = sql & ",tb5.G0C611 as tb5_G0C611"
        sql = sql & ",tb5.G0C612 as tb5_G0C612"
        sql = sql & ",tb5.G0C613 as tb5_G0C613"
        sql = sql & ",tb5.G0C614 as tb5_G0C614"
        sql = sql & ",tb5.G0C615 as tb5_G0C615"
        sql = sql & ",tb5.G0C616 as tb5_G0C616"
        sql = sql & ",tb5.G0C617 as tb5_G0C617"
        sql = sql & ",tb5.G0C618 as tb5_G0C618"
        sql = sql & ",tb5.G0C619 as tb5_G0C619"
        sql = sql & ",tb5.G0C620 as tb5_G0C620"
        sql = sql & ",tb5.G0C621 as tb5_G0C621"
        sql = sql & ",tb5.G0C622 as tb5_G0C622"
        sql = sql & ",tb5.G0C623 as tb5_G0C623"
        sql = sql & ",tb5.G0C624 as tb5_G0C624"
        sql = sql & ",tb5.G0C625 as tb5_G0C625"
        sql = sql & ",tb5.G0C626 as tb5_G0C626"
        sql = sql & " from GETUC0_AK as tb1"
        ' Because these are inner joins, a GETUC0_AK row is returned only when all four companion
        ' tables have a row with the same TUKI, TCD and HCD. If any companion row is missing, none
        ' of the five tables is updated for that key. NENDO plays no part in the join condition.
        sql = sql & " inner join GETUC02_AK as tb2 on tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        sql = sql & " inner join GETUC03_AK as tb3 on tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        sql = sql & " inner join GETUC04_AK as tb4 on tb1.TUKI =  tb4.TUKI and tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD"
        sql = sql & " inner join GETUC05_AK as tb5 on tb1.TUKI =  tb5.TUKI and tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD"

        ' The month is wrapped in single quotes, with any embedded quote doubled so it remains one
        ' string literal. PrefectureCode and InsurerNumber are embedded unquoted, as numbers, via
        ' ToString.
        sql = sql & " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' ExecuteSql2 supplies the reader. It remains open while the per-row UPDATEs below are
            ' sent through ExecuteSql.
            wkOdrRd = _database.ExecuteSql2(sql)

            ' When no rows match, the loop is skipped and nothing is written, yet the method still
            ' completes and returns True.
            If wkOdrRd.HasRows Then

                Do While wkOdrRd.Read
                    ' Each field converts implicitly from Object to Decimal. A NULL (DBNull) in
                    ' any of these columns raises InvalidCastException. The Catch then wraps it,
                    ' so processing stops partway, after the rows already handled have been
                    ' written.
                    Dim tb1_G0C075 As Decimal = wkOdrRd("tb1_G0C075")
                    Dim tb1_G0C076 As Decimal = wkOdrRd("tb1_G0C076")
                    Dim tb1_G0C077 As Decimal = wkOdrRd("tb1_G0C077")
                    Dim tb1_G0C078 As Decimal = wkOdrRd("tb1_G0C078")
                    Dim tb1_G0C079 As Decimal = wkOdrRd("tb1_G0C079")
                    Dim tb1_G0C080 As Decimal = wkOdrRd("tb1_G0C080")
                    Dim tb1_G0C081 As Decimal = wkOdrRd("tb1_G0C081")
                    Dim tb1_G0C082 As Decimal = wkOdrRd("tb1_G0C082")
                    Dim tb1_G0C083 As Decimal = wkOdrRd("tb1_G0C083")
                    Dim tb1_G0C087 As Decimal = wkOdrRd("tb1_G0C087")
                    Dim tb1_G0C089 As Decimal = wkOdrRd("tb1_G0C089")
                    Dim tb1_G0C109 As Decimal = wkOdrRd("tb1_G0C109")
                    Dim tb1_G0C110 As Decimal = wkOdrRd("tb1_G0C110")
                    Dim tb1_G0C111 As Decimal = wkOdrRd("tb1_G0C111")
                    Dim tb1_G0C112 As Decimal = wkOdrRd("tb1_G0C112")
                    Dim tb5_G0C603 As Decimal = wkOdrRd("tb5_G0C603")
                    Dim tb5_G0C604 As Decimal = wkOdrRd("tb5_G0C604")
                    Dim tb5_G0C605 As Decimal = wkOdrRd("tb5_G0C605")
                    Dim tb5_G0C606 As Decimal = wkOdrRd("tb5_G0C606")
                    Dim tb5_G0C607 As Decimal = wkOdrRd("tb5_G0C607")
                    Dim tb5_G0C608 As Decimal = wkOdrRd("tb5_G0C608")
                    Dim tb5_G0C609 As Decimal = wkOdrRd("tb5_G0C609")
                    Dim tb5_G0C610 As Decimal = wkOdrRd("tb5_G0C610")
                    Dim tb5_G0C611 As Decimal = wkOdrRd("tb5_G0C611")
                    Dim tb5_G0C615 As Decimal = wkOdrRd("tb5_G0C615")
                    Dim tb5_G0C617 As Decimal = wkOdrRd("tb5_G0C617")
                    Dim tb5_G0C620 As Decimal = wkOdrRd("tb5_G0C620")
                    Dim tb5_G0C621 As Decimal = wkOdrRd("tb5_G0C621")
                    Dim tb5_G0C622 As Decimal = wkOdrRd("tb5_G0C622")
                    Dim tb5_G0C623 As Decimal = wkOdrRd("tb5_G0C623")
                    Dim tb2_G0C438 As Decimal = wkOdrRd("tb2_G0C438")
                    Dim tb2_G0C439 As Decimal = wkOdrRd("tb2_G0C439")
                    Dim tb2_G0C440 As Decimal = wkOdrRd("tb2_G0C440")
                    Dim tb2_G0C441 As Decimal = wkOdrRd("tb2_G0C441")
                    Dim tb2_G0C442 As Decimal = wkOdrRd("tb2_G0C442")
                    Dim tb2_G0C443 As Decimal = wkOdrRd("tb2_G0C443")
                    Dim tb2_G0C444 As Decimal = wkOdrRd("tb2_G0C444")
                    Dim tb2_G0C445 As Decimal = wkOdrRd("tb2_G0C445")
                    Dim tb2_G0C446 As Decimal = wkOdrRd("tb2_G0C446")
                    Dim tb2_G0C450 As Decimal = wkOdrRd("tb2_G0C450")
                    Dim tb2_G0C452 As Decimal = wkOdrRd("tb2_G0C452")
                    Dim tb2_G0C455 As Decimal = wkOdrRd("tb2_G0C455")
                    Dim tb2_G0C456 As Decimal = wkOdrRd("tb2_G0C456")
                    Dim tb2_G0C457 As Decimal = wkOdrRd("tb2_G0C457")
                    Dim tb2_G0C458 As Decimal = wkOdrRd("tb2_G0C458")
                    Dim tb3_G0C462 As Decimal = wkOdrRd("tb3_G0C462")
                    Dim tb3_G0C463 As Decimal = wkOdrRd("tb3_G0C463")
                    Dim tb3_G0C464 As Decimal = wkOdrRd("tb3_G0C464")
                    Dim tb3_G0C465 As Decimal = wkOdrRd("tb3_G0C465")
                    Dim tb3_G0C466 As Decimal = wkOdrRd("tb3_G0C466")
                    Dim tb3_G0C467 As Decimal = wkOdrRd("tb3_G0C467")
                    Dim tb3_G0C468 As Decimal = wkOdrRd("tb3_G0C468")
                    Dim tb3_G0C469 As Decimal = wkOdrRd("tb3_G0C469")
                    Dim tb3_G0C470 As Decimal = wkOdrRd("tb3_G0C470")
                    Dim tb3_G0C474 As Decimal = wkOdrRd("tb3_G0C474")
                    Dim tb3_G0C476 As Decimal = wkOdrRd("tb3_G0C476")
                    Dim tb3_G0C479 As Decimal = wkOdrRd("tb3_G0C479")
                    Dim tb3_G0C480 As Decimal = wkOdrRd("tb3_G0C480")
                    Dim tb3_G0C481 As Decimal = wkOdrRd("tb3_G0C481")
                    Dim tb3_G0C482 As Decimal = wkOdrRd("tb3_G0C482")
                    Dim tb4_G0C486 As Decimal = wkOdrRd("tb4_G0C486")
                    Dim tb4_G0C487 As Decimal = wkOdrRd("tb4_G0C487")
                    Dim tb4_G0C488 As Decimal = wkOdrRd("tb4_G0C488")
                    Dim tb4_G0C489 As Decimal = wkOdrRd("tb4_G0C489")
                    Dim tb4_G0C490 As Decimal = wkOdrRd("tb4_G0C490")
                    Dim tb4_G0C491 As Decimal = wkOdrRd("tb4_G0C491")
                    Dim tb4_G0C492 As Decimal = wkOdrRd("tb4_G0C492")
                    Dim tb4_G0C493 As Decimal = wkOdrRd("tb4_G0C493")
                    Dim tb4_G0C494 As Decimal = wkOdrRd("tb4_G0C494")
                    Dim tb4_G0C498 As Decimal = wkOdrRd("tb4_G0C498")
                    Dim tb4_G0C500 As Decimal = wkOdrRd("tb4_G0C500")
                    Dim tb4_G0C503 As Decimal = wkOdrRd("tb4_G0C503")
                    Dim tb4_G0C504 As Decimal = wkOdrRd("tb4_G0C504")
                    Dim tb4_G0C505 As Decimal = wkOdrRd("tb4_G0C505")
                    Dim tb4_G0C506 As Decimal = wkOdrRd("tb4_G0C506")

                    ' Each subtotal sums input columns spaced three apart. For example, G0C084 =
                    ' 075 + 078 + 081, so 10, 20 and 30 give 60. The previously stored G0C084 is
                    ' selected but never read, because the value is always recomputed from its
                    ' inputs.
                    Dim G0C084 As Decimal = tb1_G0C075 + tb1_G0C078 + tb1_G0C081
                    Dim G0C085 As Decimal = tb1_G0C076 + tb1_G0C079 + tb1_G0C082
                    Dim G0C086 As Decimal = tb1_G0C077 + tb1_G0C080 + tb1_G0C083

                    ' GETUC05_AK follows the identical stride on 603–611, producing its subtotals
                    ' for columns 612–614.
                    Dim G0C612 As Decimal = tb5_G0C603 + tb5_G0C606 + tb5_G0C609
                    Dim G0C613 As Decimal = tb5_G0C604 + tb5_G0C607 + tb5_G0C610
                    Dim G0C614 As Decimal = tb5_G0C605 + tb5_G0C608 + tb5_G0C611


                    ' GETUC02_AK uses the same pattern on 438–446, producing subtotals for
                    ' 447–449.
                    Dim G0C447 As Decimal = tb2_G0C438 + tb2_G0C441 + tb2_G0C444
                    Dim G0C448 As Decimal = tb2_G0C439 + tb2_G0C442 + tb2_G0C445
                    Dim G0C449 As Decimal = tb2_G0C440 + tb2_G0C443 + tb2_G0C446


                    ' GETUC03_AK uses the same pattern on 462–470, producing subtotals for
                    ' 471–473.
                    Dim G0C471 As Decimal = tb3_G0C462 + tb3_G0C465 + tb3_G0C468
                    Dim G0C472 As Decimal = tb3_G0C463 + tb3_G0C466 + tb3_G0C469
                    Dim G0C473 As Decimal = tb3_G0C464 + tb3_G0C467 + tb3_G0C470

                    ' GETUC04_AK uses the same pattern on 486–494, producing subtotals for
                    ' 495–497.
                    Dim G0C495 As Decimal = tb4_G0C486 + tb4_G0C489 + tb4_G0C492
                    Dim G0C496 As Decimal = tb4_G0C487 + tb4_G0C490 + tb4_G0C493

                    ' Third subtotal for GETUC04_AK, from 488, 491 and 494.
                    Dim G0C497 As Decimal = tb4_G0C488 + tb4_G0C491 + tb4_G0C494

                    ' The first UPDATE targets GETUC0_AK. Each Decimal is turned into text by the
                    ' & operator and lands in the statement as a numeric literal.
                    upSQL = "UPDATE GETUC0_AK SET "
                    upSQL = upSQL & " G0C084 =  " & G0C084
                    upSQL = upSQL & ",G0C085 =  " & G0C085
                    upSQL = upSQL & ",G0C086 =  " & G0C086

                    ' Because + binds tighter than &, each sum is computed as a Decimal before
                    ' being appended. With G0C084 = 60, G0C087 = 5 and G0C110 = 7, the statement
                    ' gets 72, not 6057. Replacing + with & here would concatenate digits instead
                    ' of adding. The three totals each add a different set of extra columns: 087
                    ' and 110 to the first, 111 to the second, and 089, 109 and 112 to the third.
                    upSQL = upSQL & ",G0C090 =  " & G0C084 + tb1_G0C087 + tb1_G0C110
                    upSQL = upSQL & ",G0C091 =  " & G0C085 + tb1_G0C111
                    upSQL = upSQL & ",G0C092 =  " & G0C086 + tb1_G0C089 + tb1_G0C109 + tb1_G0C112

                    ' All 27 columns from G0C113 through G0C139 are set to zero on every run,
                    ' whatever they held before; only GETUC0_AK gets this reset.
                    upSQL = upSQL & ",G0C113 =  " & 0
                    upSQL = upSQL & ",G0C114 =  " & 0
                    upSQL = upSQL & ",G0C115 =  " & 0
                    upSQL = upSQL & ",G0C116 =  " & 0
                    upSQL = upSQL & ",G0C117 =  " & 0
                    upSQL = upSQL & ",G0C118 =  " & 0
                    upSQL = upSQL & ",G0C119 =  " & 0
                    upSQL = upSQL & ",G0C120 =  " & 0
                    upSQL = upSQL & ",G0C121 =  " & 0
                    upSQL = upSQL & ",G0C122 =  " & 0
                    upSQL = upSQL & ",G0C123 =  " & 0
                    upSQL = upSQL & ",G0C124 =  " & 0
                    upSQL = upSQL & ",G0C125 =  " & 0
                    upSQL = upSQL & ",G0C126 =  " & 0
                    upSQL = upSQL & ",G0C127 =  " & 0
                    upSQL = upSQL & ",G0C128 =  " & 0
                    upSQL = upSQL & ",G0C129 =  " & 0
                    upSQL = upSQL & ",G0C130 =  " & 0
                    upSQL = upSQL & ",G0C131 =  " & 0
                    upSQL = upSQL & ",G0C132 =  " & 0
                    upSQL = upSQL & ",G0C133 =  " & 0
                    upSQL = upSQL & ",G0C134 =  " & 0
                    upSQL = upSQL & ",G0C135 =  " & 0
                    upSQL = upSQL & ",G0C136 =  " & 0
                    upSQL = upSQL & ",G0C137 =  " & 0
                    upSQL = upSQL & ",G0C138 =  " & 0
                    upSQL = upSQL & ",G0C139 =  " & 0

                    ' The key comes from the current reader row rather than from the filter
                    ' members, and it has no NENDO term. Every GETUC0_AK row sharing this TUKI,
                    ' TCD and HCD therefore receives the same values. TUKI is escaped again
                    ' because it is placed inside quotes once more.
                    upSQL = upSQL & " where" &
                                    " TUKI = '" & Replace(wkOdrRd("tb1_TUKI").ToString(), "'", "''") & "'" &
                                    " and TCD = " & wkOdrRd("tb1_TCD") &
                                    " and HCD = " & wkOdrRd("tb1_HCD") & ";"
                    ' Runs immediately, before the next table's statement is built; the method
                    ' itself issues no rollback if a later UPDATE fails.
                    _database.ExecuteSql(upSQL)

                    ' The second UPDATE writes the GETUC02_AK subtotals and totals under the same
                    ' key as the first.
                    upSQL = "UPDATE GETUC02_AK SET "
                    upSQL = upSQL & " G0C447 =  " & G0C447
                    upSQL = upSQL & ",G0C448 =  " & G0C448
                    upSQL = upSQL & ",G0C449 =  " & G0C449

                    ' Totals mirror GETUC0_AK at shifted offsets: the first adds 450 and 456, the
                    ' second adds 457, and the third adds 452, 455 and 458.
                    upSQL = upSQL & ",G0C459 =  " & G0C447 + tb2_G0C450 + tb2_G0C456
                    upSQL = upSQL & ",G0C460 =  " & G0C448 + tb2_G0C457
                    upSQL = upSQL & ",G0C461 =  " & G0C449 + tb2_G0C452 + tb2_G0C455 + tb2_G0C458

                    upSQL = upSQL & " where" &
                                    " TUKI = '" & Replace(wkOdrRd("tb1_TUKI").ToString(), "'", "''") & "'" &
                                    " and TCD = " & wkOdrRd("tb1_TCD") &
                                    " and HCD = " & wkOdrRd("tb1_HCD") & ";"
                    _database.ExecuteSql(upSQL)

                    ' The third UPDATE writes GETUC03_AK under the same key.
                    upSQL = "UPDATE GETUC03_AK SET "
                    upSQL = upSQL & " G0C471 =  " & G0C471
                    upSQL = upSQL & ",G0C472 =  " & G0C472
                    upSQL = upSQL & ",G0C473 =  " & G0C473

                    ' The first total adds 474 and 480, the second adds 481, and the third adds
                    ' 476, 479 and 482. For example, subtotals of 60, 0 and 0 with 474 = 4 and 480
                    ' = 6 give 70 for G0C483.
                    upSQL = upSQL & ",G0C483 =  " & G0C471 + tb3_G0C474 + tb3_G0C480
                    upSQL = upSQL & ",G0C484 =  " & G0C472 + tb3_G0C481
                    upSQL = upSQL & ",G0C485 =  " & G0C473 + tb3_G0C476 + tb3_G0C479 + tb3_G0C482

                    upSQL = upSQL & " where" &
                                    " TUKI = '" & Replace(wkOdrRd("tb1_TUKI").ToString(), "'", "''") & "'" &
                                    " and TCD = " & wkOdrRd("tb1_TCD") &
                                    " and HCD = " & wkOdrRd("tb1_HCD") & ";"
                    _database.ExecuteSql(upSQL)

                    ' The fourth UPDATE writes GETUC04_AK under the same key.
                    upSQL = "UPDATE GETUC04_AK SET "
                    upSQL = upSQL & " G0C495 =  " & G0C495
                    upSQL = upSQL & ",G0C496 =  " & G0C496
                    upSQL = upSQL & ",G0C497 =  " & G0C497

                    ' The first total adds 498 and 504, the second adds 505, and the third adds
                    ' 500, 503 and 506.
                    upSQL = upSQL & ",G0C507 =  " & G0C495 + tb4_G0C498 + tb4_G0C504
                    upSQL = upSQL & ",G0C508 =  " & G0C496 + tb4_G0C505
                    upSQL = upSQL & ",G0C509 =  " & G0C497 + tb4_G0C500 + tb4_G0C503 + tb4_G0C506

                    upSQL = upSQL & " where" &
                                    " TUKI = '" & Replace(wkOdrRd("tb1_TUKI").ToString(), "'", "''") & "'" &
                                    " and TCD = " & wkOdrRd("tb1_TCD") &
                                    " and HCD = " & wkOdrRd("tb1_HCD") & ";"
                    _database.ExecuteSql(upSQL)


                    ' The last UPDATE writes GETUC05_AK under the same key. Its subtotals come
                    ' from tb5 even though it sits at the end of the select list.
                    upSQL = "UPDATE GETUC05_AK SET "
                    upSQL = upSQL & " G0C612 =  " & G0C612
                    upSQL = upSQL & ",G0C613 =  " & G0C613
                    upSQL = upSQL & ",G0C614 =  " & G0C614

                    ' The first total adds 615 and 621, the second adds 622, and the third adds
                    ' 617, 620 and 623.
                    upSQL = upSQL & ",G0C624 =  " & G0C612 + tb5_G0C615 + tb5_G0C621
                    upSQL = upSQL & ",G0C625 =  " & G0C613 + tb5_G0C622
                    upSQL = upSQL & ",G0C626 =  " & G0C614 + tb5_G0C617 + tb5_G0C620 + tb5_G0C623

                    upSQL = upSQL & " where" &
                                    " TUKI = '" & Replace(wkOdrRd("tb1_TUKI").ToString(), "'", "''") & "'" &
                                    " and TCD = " & wkOdrRd("tb1_TCD") &
                                    " and HCD = " & wkOdrRd("tb1_HCD") & ";"
                    _database.ExecuteSql(upSQL)


                Loop

            End If
            ' Reached only when the query and every UPDATE succeeded, including the case where no
            ' row matched.
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the failing SQL step can still be traced.
            Throw New Exception("GC0更43_AK " & ex.Message, ex)
        Finally
            ' Runs on both success and failure to release the reader; the Nothing check covers the
            ' case where ExecuteSql2 threw before assigning it.
            If wkOdrRd IsNot Nothing Then
                wkOdrRd.Dispose()
            End If
        End Try
        ' Always True here, since every failure path leaves through the rethrow in the Catch.
        Return rtn

    End Function
End Class
