Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ


    ''' <summary>
    ''' Recalculates every JISY082 row of FiscalYear and PrefectureNumber chosen by gikbn1 and
    ''' writes the results back one row at a time. When no row matches, nothing is written and the
    ''' result is still True.
    ''' </summary>
    Public Function J07015更(gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned one; if the query itself throws, there is nothing to dispose.
        Dim OdbcDr As OdbcDataReader = Nothing
        ' Readflg is the value returned at the end of the method; it starts False and is changed
        ' in one place only, after the loop.
        Dim Readflg As Boolean = False
        ' Every column gets a tb1_ alias, and the loop reads values by those alias names, so
        ' renaming or dropping an alias here breaks the matching OdbcDr.Item call at run time, not
        ' at compile time.
        Dim Wsql As String = "select "
        ' PKSEQ takes no part in any calculation; it is the key that the per-row UPDATE uses to
        ' reach exactly the row it came from.
        Wsql += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO feeds the Date variable used for the rate lookup. Taken directly from the reader,
        ' it also goes into every JISY08F12A filter.
        Wsql += ",tb1.NENDO as tb1_NENDO"
        Wsql += ",tb1.TUKI as tb1_TUKI"
        ' TCD and HCD are read back from each row only to build the JISY08F12A filters; the WHERE
        ' clause already fixes TCD to PrefectureNumber.
        Wsql += ",tb1.TCD as tb1_TCD"
        Wsql += ",tb1.HCD as tb1_HCD"
        Wsql += ",tb1.DIV as tb1_DIV"
        Wsql += ",tb1.CHKKEY as tb1_CHKKEY"
        Wsql += ",tb1.J0001 as tb1_J0001"
        ' From here the J columns fall into groups by their tens digit, J0011 to J0019 being the
        ' first. In each group the first, second, fifth and sixth columns are inputs, and in some
        ' groups the fourth or seventh as well. The third column and the eighth and ninth pair are
        ' the values recomputed below.
        Wsql += ",tb1.J0011 as tb1_J0011"
        Wsql += ",tb1.J0012 as tb1_J0012"
        Wsql += ",tb1.J0013 as tb1_J0013"
        Wsql += ",tb1.J0014 as tb1_J0014"
        Wsql += ",tb1.J0015 as tb1_J0015"
        Wsql += ",tb1.J0016 as tb1_J0016"
        Wsql += ",tb1.J0017 as tb1_J0017"
        Wsql += ",tb1.J0018 as tb1_J0018"
        Wsql += ",tb1.J0019 as tb1_J0019"
        Wsql += ",tb1.J0021 as tb1_J0021"
        Wsql += ",tb1.J0022 as tb1_J0022"
        Wsql += ",tb1.J0023 as tb1_J0023"
        Wsql += ",tb1.J0024 as tb1_J0024"
        Wsql += ",tb1.J0025 as tb1_J0025"
        Wsql += ",tb1.J0026 as tb1_J0026"
        Wsql += ",tb1.J0027 as tb1_J0027"
        Wsql += ",tb1.J0028 as tb1_J0028"
        Wsql += ",tb1.J0029 as tb1_J0029"
        Wsql += ",tb1.J0031 as tb1_J0031"
        Wsql += ",tb1.J0032 as tb1_J0032"
        Wsql += ",tb1.J0033 as tb1_J0033"
        Wsql += ",tb1.J0034 as tb1_J0034"
        Wsql += ",tb1.J0035 as tb1_J0035"
        Wsql += ",tb1.J0036 as tb1_J0036"
        Wsql += ",tb1.J0037 as tb1_J0037"
        Wsql += ",tb1.J0038 as tb1_J0038"
        Wsql += ",tb1.J0039 as tb1_J0039"
        Wsql += ",tb1.J0041 as tb1_J0041"
        Wsql += ",tb1.J0042 as tb1_J0042"
        Wsql += ",tb1.J0043 as tb1_J0043"
        Wsql += ",tb1.J0044 as tb1_J0044"
        Wsql += ",tb1.J0045 as tb1_J0045"
        Wsql += ",tb1.J0046 as tb1_J0046"
        Wsql += ",tb1.J0047 as tb1_J0047"
        Wsql += ",tb1.J0048 as tb1_J0048"
        Wsql += ",tb1.J0049 as tb1_J0049"
        Wsql += ",tb1.J0051 as tb1_J0051"
        Wsql += ",tb1.J0052 as tb1_J0052"
        Wsql += ",tb1.J0053 as tb1_J0053"
        Wsql += ",tb1.J0054 as tb1_J0054"
        Wsql += ",tb1.J0055 as tb1_J0055"
        Wsql += ",tb1.J0056 as tb1_J0056"
        Wsql += ",tb1.J0057 as tb1_J0057"
        Wsql += ",tb1.J0058 as tb1_J0058"
        Wsql += ",tb1.J0059 as tb1_J0059"
        Wsql += ",tb1.J0061 as tb1_J0061"
        Wsql += ",tb1.J0062 as tb1_J0062"
        Wsql += ",tb1.J0071 as tb1_J0071"
        Wsql += ",tb1.J0072 as tb1_J0072"
        Wsql += ",tb1.J0073 as tb1_J0073"
        Wsql += ",tb1.J0075 as tb1_J0075"
        Wsql += ",tb1.J0076 as tb1_J0076"
        Wsql += ",tb1.J0078 as tb1_J0078"
        Wsql += ",tb1.J0079 as tb1_J0079"
        Wsql += ",tb1.J0081 as tb1_J0081"
        Wsql += ",tb1.J0082 as tb1_J0082"
        Wsql += ",tb1.J0083 as tb1_J0083"
        Wsql += ",tb1.J0085 as tb1_J0085"
        Wsql += ",tb1.J0086 as tb1_J0086"
        Wsql += ",tb1.J0088 as tb1_J0088"
        Wsql += ",tb1.J0089 as tb1_J0089"
        Wsql += ",tb1.J0091 as tb1_J0091"
        Wsql += ",tb1.J0092 as tb1_J0092"
        Wsql += ",tb1.J0093 as tb1_J0093"
        Wsql += ",tb1.J0095 as tb1_J0095"
        Wsql += ",tb1.J0096 as tb1_J0096"
        Wsql += ",tb1.J0098 as tb1_J0098"
        Wsql += ",tb1.J0099 as tb1_J0099"
        Wsql += ",tb1.J0101 as tb1_J0101"
        Wsql += ",tb1.J0102 as tb1_J0102"
        Wsql += ",tb1.J0103 as tb1_J0103"
        Wsql += ",tb1.J0105 as tb1_J0105"
        Wsql += ",tb1.J0106 as tb1_J0106"
        Wsql += ",tb1.J0108 as tb1_J0108"
        Wsql += ",tb1.J0109 as tb1_J0109"
        Wsql += ",tb1.J0111 as tb1_J0111"
        Wsql += ",tb1.J0112 as tb1_J0112"
        Wsql += ",tb1.J0113 as tb1_J0113"
        Wsql += ",tb1.J0115 as tb1_J0115"
        Wsql += ",tb1.J0116 as tb1_J0116"
        Wsql += ",tb1.J0118 as tb1_J0118"
        Wsql += ",tb1.J0119 as tb1_J0119"
        Wsql += ",tb1.J0121 as tb1_J0121"
        Wsql += ",tb1.J0122 as tb1_J0122"
        Wsql += ",tb1.J0131 as tb1_J0131"
        Wsql += ",tb1.J0132 as tb1_J0132"
        Wsql += ",tb1.J0133 as tb1_J0133"
        Wsql += ",tb1.J0134 as tb1_J0134"
        Wsql += ",tb1.J0135 as tb1_J0135"
        Wsql += ",tb1.J0136 as tb1_J0136"
        Wsql += ",tb1.J0137 as tb1_J0137"
        Wsql += ",tb1.J0138 as tb1_J0138"
        Wsql += ",tb1.J0139 as tb1_J0139"
        Wsql += ",tb1.J0141 as tb1_J0141"
        Wsql += ",tb1.J0142 as tb1_J0142"
        Wsql += ",tb1.J0143 as tb1_J0143"
        Wsql += ",tb1.J0144 as tb1_J0144"
        Wsql += ",tb1.J0145 as tb1_J0145"
        Wsql += ",tb1.J0146 as tb1_J0146"
        Wsql += ",tb1.J0147 as tb1_J0147"
        Wsql += ",tb1.J0148 as tb1_J0148"
        Wsql += ",tb1.J0149 as tb1_J0149"
        Wsql += ",tb1.J0151 as tb1_J0151"
        Wsql += ",tb1.J0152 as tb1_J0152"
        Wsql += ",tb1.J0161 as tb1_J0161"
        Wsql += ",tb1.J0162 as tb1_J0162"
        Wsql += ",tb1.J0163 as tb1_J0163"
        Wsql += ",tb1.J0165 as tb1_J0165"
        Wsql += ",tb1.J0166 as tb1_J0166"
        Wsql += ",tb1.J0167 as tb1_J0167"
        Wsql += ",tb1.J0168 as tb1_J0168"
        Wsql += ",tb1.J0169 as tb1_J0169"
        Wsql += ",tb1.J0171 as tb1_J0171"
        Wsql += ",tb1.J0172 as tb1_J0172"
        Wsql += ",tb1.J0173 as tb1_J0173"
        Wsql += ",tb1.J0175 as tb1_J0175"
        Wsql += ",tb1.J0176 as tb1_J0176"
        Wsql += ",tb1.J0177 as tb1_J0177"
        Wsql += ",tb1.J0178 as tb1_J0178"
        Wsql += ",tb1.J0179 as tb1_J0179"
        Wsql += ",tb1.J0181 as tb1_J0181"
        Wsql += ",tb1.J0182 as tb1_J0182"
        Wsql += ",tb1.J0191 as tb1_J0191"
        Wsql += ",tb1.J0192 as tb1_J0192"
        Wsql += ",tb1.J0193 as tb1_J0193"
        ' Each of the ten 入力フラグ columns governs one recomputed pair. Because Option Strict is Off,
        ' the loop compares them with 0 through late binding, with no explicit conversion of the
        ' Object the reader returns.
        Wsql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        Wsql += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        Wsql += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        Wsql += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        Wsql += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        Wsql += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        Wsql += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        Wsql += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        Wsql += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        Wsql += ",tb1.入力フラグ10 as tb1_入力フラグ10"
        ' Every WHERE fragment appended after this begins with spaces, so the joined pieces never
        ' run together. Filter values go in as text, with NENDO quoted and TCD, HCD and gikbn1
        ' unquoted.
        Wsql += " from JISY082 as tb1"
        ' Rows match when gikbn1 is 0 and HCD equals InsurerNumber, or when gikbn1 is 1 and the
        ' insurer's SEL in 保険者マスタ is 1. Any other gikbn1 value matches no row. HCD is compared as
        ' a number, so only insurer codes 1 through 299 are recalculated.
        Wsql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                & " and   " & gikbn1.ToString & " = 0) or ( " _
                & "(select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD) " _
                & " = 1 " _
                & " and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.HCD between 001 and 299 "
        ' The Try covers the query, every lookup and every UPDATE, so an error at any of these
        ' steps reaches the single Catch below.
        Try
            ' The reader stays open for the whole loop while the Refer2 and ExecuteSql calls for
            ' each row run alongside it.
            OdbcDr = _database.ExecuteSql2(Wsql)
            ' When HasRows is False, none of the working variables below are used, and control
            ' goes straight to setting Readflg.
            If OdbcDr.HasRows Then
                ' Because Option Strict is Off, NENDO is converted to Date on assignment, and a
                ' value that cannot be read as a date throws there. Since W年度 is a Date, the rate
                ' filter later contains its date text, while the JISY08F12A filters use the raw
                ' NENDO value.
                Dim W年度 As Date
                ' These Decimals hold one row's inputs. They are declared once before the loop,
                ' and every one is reassigned for each row before any use, so no value from the
                ' previous row reaches a calculation.
                Dim W11 As Decimal
                Dim W12 As Decimal
                Dim W15 As Decimal
                Dim W16 As Decimal
                Dim W17 As Decimal
                ' The 08 and 09 amounts of the 15, 25, 35 and 45 groups come from JISY08F12A. They
                ' enter only the base and 出産月 totals, never the 後期 or 介護 totals.
                Dim W1508 As Decimal
                Dim W1509 As Decimal
                Dim W31 As Decimal
                Dim W32 As Decimal
                Dim W34 As Decimal
                Dim W35 As Decimal
                Dim W36 As Decimal
                Dim W37 As Decimal
                Dim W2508 As Decimal
                Dim W2509 As Decimal
                Dim W51 As Decimal
                Dim W52 As Decimal
                Dim W54 As Decimal
                Dim W55 As Decimal
                Dim W56 As Decimal
                Dim W57 As Decimal
                Dim W71 As Decimal
                Dim W72 As Decimal
                Dim W75 As Decimal
                Dim W76 As Decimal
                Dim W3508 As Decimal
                Dim W3509 As Decimal
                Dim W91 As Decimal
                Dim W92 As Decimal
                Dim W95 As Decimal
                Dim W96 As Decimal
                Dim W4508 As Decimal
                Dim W4509 As Decimal
                Dim W111 As Decimal
                Dim W112 As Decimal
                Dim W115 As Decimal
                Dim W116 As Decimal
                Dim W131 As Decimal
                Dim W132 As Decimal
                Dim W134 As Decimal
                Dim W135 As Decimal
                Dim W136 As Decimal

                Dim W141 As Decimal
                Dim W142 As Decimal
                Dim W145 As Decimal
                Dim W146 As Decimal
                Dim W147 As Decimal

                Dim W161 As Decimal
                Dim W162 As Decimal
                Dim W165 As Decimal
                Dim W166 As Decimal
                Dim W171 As Decimal
                Dim W172 As Decimal
                Dim W175 As Decimal
                Dim W176 As Decimal
                Dim W177 As Decimal
                Dim WRate09 As Decimal '率
                ' Each total has a companion ending in 2. The plain total adds the eighth-column
                ' values of its groups and the companion adds the ninth-column values, so the two
                ' sums stay parallel term by term.
                Dim W診療基礎分頭月 As Decimal
                Dim W診療基礎分頭月2 As Decimal
                Dim W診療出産月 As Decimal
                Dim W診療出産月2 As Decimal
                Dim W診療後期計 As Decimal
                Dim W診療後期計2 As Decimal
                Dim W診療介護再掲計 As Decimal
                Dim W診療介護再掲計2 As Decimal
                Dim W分母 As Decimal
                Dim W分子 As Decimal

                ' Every J value read here is converted to Decimal. A NULL in any of them throws,
                ' which ends the run at that row.
                Do While OdbcDr.Read()
                    ' W年度 has to be set before the rate lookup further down, which is its only
                    ' use.
                    W年度 = OdbcDr.Item("tb1_NENDO")
                    ' Each input is read by alias and converted from Object to Decimal by Option
                    ' Strict Off conversion, so a non-numeric value throws here just as a NULL
                    ' does.
                    W11 = OdbcDr.Item("tb1_J0011")
                    W12 = OdbcDr.Item("tb1_J0012")
                    W15 = OdbcDr.Item("tb1_J0015")
                    W16 = OdbcDr.Item("tb1_J0016")
                    W17 = OdbcDr.Item("tb1_J0017")
                    ' These 08 and 09 amounts come from JISY08F12A for the same NENDO, TCD and
                    ' HCD. They are added to the group totals and also copied into J0028, J0029
                    ' and their counterparts in the other groups. Each lookup is a separate query
                    ' per row.
                    W1508 = Refer2("JISY08F12A", "J1508", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    ' Each Refer2 call receives a table, a column and a filter built from this
                    ' row's NENDO, TCD and HCD. Here its result is converted to Decimal on
                    ' assignment. These eight calls, the 24 copied columns in the UPDATE and the
                    ' rate lookup make 33 Refer2 calls per row.
                    W1509 = Refer2("JISY08F12A", "J1509", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    ' Group 30 also reads J0034 and J0037, which adjust its ninth-column value.
                    W31 = OdbcDr.Item("tb1_J0031")
                    W32 = OdbcDr.Item("tb1_J0032")
                    W34 = OdbcDr.Item("tb1_J0034")
                    W35 = OdbcDr.Item("tb1_J0035")
                    W36 = OdbcDr.Item("tb1_J0036")
                    W37 = OdbcDr.Item("tb1_J0037")
                    W2508 = Refer2("JISY08F12A", "J2508", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    W2509 = Refer2("JISY08F12A", "J2509", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    ' Group 50 mirrors group 30, including the J0054 and J0057 adjustments.
                    W51 = OdbcDr.Item("tb1_J0051")
                    W52 = OdbcDr.Item("tb1_J0052")
                    W54 = OdbcDr.Item("tb1_J0054")
                    W55 = OdbcDr.Item("tb1_J0055")
                    W56 = OdbcDr.Item("tb1_J0056")
                    W57 = OdbcDr.Item("tb1_J0057")
                    ' Group 70 reads only four inputs and has no seventh column; its derived ninth
                    ' value is J0072 itself.
                    W71 = OdbcDr.Item("tb1_J0071")
                    W72 = OdbcDr.Item("tb1_J0072")
                    W75 = OdbcDr.Item("tb1_J0075")
                    W76 = OdbcDr.Item("tb1_J0076")
                    W3508 = Refer2("JISY08F12A", "J3508", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    W3509 = Refer2("JISY08F12A", "J3509", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    ' Groups 90 and 110 follow the same four-input shape as group 70.
                    W91 = OdbcDr.Item("tb1_J0091")
                    W92 = OdbcDr.Item("tb1_J0092")
                    W95 = OdbcDr.Item("tb1_J0095")
                    W96 = OdbcDr.Item("tb1_J0096")
                    W4508 = Refer2("JISY08F12A", "J4508", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    W4509 = Refer2("JISY08F12A", "J4509", "NENDO" & " = '" & OdbcDr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr.Item("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr.Item("tb1_HCD"), "")
                    W111 = OdbcDr.Item("tb1_J0111")
                    W112 = OdbcDr.Item("tb1_J0112")
                    W115 = OdbcDr.Item("tb1_J0115")
                    W116 = OdbcDr.Item("tb1_J0116")
                    ' Group 130 reads J0134 for its adjustment but not J0137. The amount added to
                    ' its ninth value comes from the rate instead.
                    W131 = OdbcDr.Item("tb1_J0131")
                    W132 = OdbcDr.Item("tb1_J0132")
                    W134 = OdbcDr.Item("tb1_J0134")
                    W135 = OdbcDr.Item("tb1_J0135")
                    W136 = OdbcDr.Item("tb1_J0136")
                    ' Group 140 reads J0147, which is added unrounded to J0142 as in group 10.
                    W141 = OdbcDr.Item("tb1_J0141")
                    W142 = OdbcDr.Item("tb1_J0142")
                    W145 = OdbcDr.Item("tb1_J0145")
                    W146 = OdbcDr.Item("tb1_J0146")
                    W147 = OdbcDr.Item("tb1_J0147")
                    ' Group 160 reads no fourth or seventh column, so its ninth value depends only
                    ' on J0168 and the rate.
                    W161 = OdbcDr.Item("tb1_J0161")
                    W162 = OdbcDr.Item("tb1_J0162")
                    W165 = OdbcDr.Item("tb1_J0165")
                    W166 = OdbcDr.Item("tb1_J0166")
                    ' Group 170 has the same shape as groups 10 and 140.
                    W171 = OdbcDr.Item("tb1_J0171")
                    W172 = OdbcDr.Item("tb1_J0172")
                    W175 = OdbcDr.Item("tb1_J0175")
                    W176 = OdbcDr.Item("tb1_J0176")
                    W177 = OdbcDr.Item("tb1_J0177")
                    ' The rate is looked up by the record's own year with 区分コード 09. It is stored
                    ' in J0001 and feeds the J0139 and J0169 derivations, so all of them follow
                    ' the same rate.
                    WRate09 = Refer2("基礎率", "率", "年度 = '" & W年度 & "' And 区分コード = 09", "")

                    ' The Wj locals are declared inside the loop without an initializer, which in
                    ' Visual Basic keeps the previous iteration's value. Each is assigned on the
                    ' very next line, so that carry-over never shows.
                    Dim Wj0018 As Decimal
                    ' Each 入力フラグNN covers one pair of J columns. A flag of 0 means both values are
                    ' derived here. Any other value keeps the stored hand-entered pair. Either way
                    ' the pair is written back, so switching a flag to 0 overwrites the
                    ' hand-entered figures on the next run.
                    Wj0018 = If(OdbcDr.Item("tb1_入力フラグ01") = 0, W11 - W15, OdbcDr.Item("tb1_J0018"))
                    ' Both members of a pair test the same flag, so a row always keeps or
                    ' recomputes a whole pair, never one member alone.
                    Dim Wj0019 As Decimal
                    ' Unlike groups 02 and 03, this pair adds J0017 without any 70 percent step.
                    ' Groups 08 and 10 follow the same pattern.
                    Wj0019 = If(OdbcDr.Item("tb1_入力フラグ01") = 0, W12 + W17, OdbcDr.Item("tb1_J0019"))

                    ' Example: with 入力フラグ02 at 0, J0031 = 1000 and J0035 = 100 give Wj0038 = 900.
                    ' Otherwise the stored J0038 is used, and that stored figure is also what
                    ' enters the base total.
                    Dim Wj0038 As Decimal
                    Wj0038 = If(OdbcDr.Item("tb1_入力フラグ02") = 0, W31 - W35, OdbcDr.Item("tb1_J0038"))
                    ' Wj0039 is computed from Wj0038, so it has to come after it. When the flag is
                    ' not 0, If evaluates only the stored branch, so the rounding is skipped and
                    ' J0039 is taken whole.
                    Dim Wj0039 As Decimal
                    ' This takes 70 percent of the derived amount, rounds it to whole units with
                    ' mode 1, then subtracts J0034 and adds J0037. For example, 1000, 100 and 50
                    ' give 700 - 100 + 50 = 650. The J0059 line applies the same rule to J0058,
                    ' J0054 and J0057.
                    Wj0039 = If(OdbcDr.Item("tb1_入力フラグ02") = 0, _common.Round(Wj0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - W34 + W37, OdbcDr.Item("tb1_J0039"))

                    ' Group 50 is derived exactly like group 30, under 入力フラグ03.
                    Dim Wj0058 As Decimal
                    Wj0058 = If(OdbcDr.Item("tb1_入力フラグ03") = 0, W51 - W55, OdbcDr.Item("tb1_J0058"))
                    ' This depends on the Wj0058 computed just above, so the two lines must stay
                    ' in this order.
                    Dim Wj0059 As Decimal
                    Wj0059 = If(OdbcDr.Item("tb1_入力フラグ03") = 0, _common.Round(Wj0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - W54 + W57, OdbcDr.Item("tb1_J0059"))

                    ' Example: Wj0018 = 500, W1508 = 20, Wj0038 = 900, W2508 = 30 and Wj0058 = 400
                    ' give 1850. Stored and derived pair values enter the sum alike.
                    W診療基礎分頭月 = Wj0018 + W1508 + Wj0038 + W2508 + Wj0058
                    ' The companion adds the ninth-column values in the same order, so any change
                    ' to one sum's terms has to be matched in the other.
                    W診療基礎分頭月2 = Wj0019 + W1509 + Wj0039 + W2509 + Wj0059

                    ' Group 70 is governed by 入力フラグ04 and takes the same J0071 minus J0075 shape
                    ' as the earlier groups.
                    Dim Wj0078 As Decimal
                    Wj0078 = If(OdbcDr.Item("tb1_入力フラグ04") = 0, W71 - W75, OdbcDr.Item("tb1_J0078"))
                    Dim Wj0079 As Decimal
                    ' In groups 04 to 06 the second value is the stored amount as is, with no rate
                    ' or adjustment applied.
                    Wj0079 = If(OdbcDr.Item("tb1_入力フラグ04") = 0, W72, OdbcDr.Item("tb1_J0079"))
                    ' Group 90 works under 入力フラグ05 with the same shape as group 70.
                    Dim Wj0098 As Decimal
                    Wj0098 = If(OdbcDr.Item("tb1_入力フラグ05") = 0, W91 - W95, OdbcDr.Item("tb1_J0098"))
                    Dim Wj0099 As Decimal
                    Wj0099 = If(OdbcDr.Item("tb1_入力フラグ05") = 0, W92, OdbcDr.Item("tb1_J0099"))

                    ' Group 110 works under 入力フラグ06 with the same shape as group 70.
                    Dim Wj0118 As Decimal
                    Wj0118 = If(OdbcDr.Item("tb1_入力フラグ06") = 0, W111 - W115, OdbcDr.Item("tb1_J0118"))
                    Dim Wj0119 As Decimal
                    Wj0119 = If(OdbcDr.Item("tb1_入力フラグ06") = 0, W112, OdbcDr.Item("tb1_J0119"))

                    ' Example: 300 + 10 + 200 + 5 + 100 give 615. The 35 and 45 amounts from
                    ' JISY08F12A enter here.
                    W診療出産月 = Wj0078 + W3508 + Wj0098 + W4508 + Wj0118
                    ' This is the ninth-column counterpart of the previous sum, with the 09
                    ' amounts in place of the 08 amounts.
                    W診療出産月2 = Wj0079 + W3509 + Wj0099 + W4509 + Wj0119

                    ' Group 130 works under 入力フラグ07, and its eighth value feeds both rounded parts
                    ' below.
                    Dim Wj0138 As Decimal
                    Wj0138 = If(OdbcDr.Item("tb1_入力フラグ07") = 0, W131 - W135, OdbcDr.Item("tb1_J0138"))

                    Dim W単後期納付金 As Decimal
                    ' Both rounded parts are computed for every row but are used only when 入力フラグ07
                    ' is 0.
                    W単後期納付金 = _common.Round(Wj0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN)

                    ' WRate09 is Decimal, so this product stays in Decimal. For example, 2000 and
                    ' 0.05 give 100 before rounding.
                    Dim W単後期再掲額 As Decimal
                    W単後期再掲額 = _common.Round(Wj0138 * WRate09, 0, enmRoundType.ROUND_DOWN)

                    Dim Wj0139 As Decimal
                    ' Example: Wj0138 = 2000, WRate09 = 0.05 and W134 = 300 give 1400 - 300 + 100
                    ' = 1200.
                    Wj0139 = If(OdbcDr.Item("tb1_入力フラグ07") = 0, W単後期納付金 - W134 + W単後期再掲額, OdbcDr.Item("tb1_J0139"))

                    ' Group 140 works under 入力フラグ08 with the same shape as group 10.
                    Dim Wj0148 As Decimal
                    Wj0148 = If(OdbcDr.Item("tb1_入力フラグ08") = 0, W141 - W145, OdbcDr.Item("tb1_J0148"))
                    Dim Wj0149 As Decimal
                    Wj0149 = If(OdbcDr.Item("tb1_入力フラグ08") = 0, W142 + W147, OdbcDr.Item("tb1_J0149"))

                    ' The 後期 totals have only two terms and include no JISY08F12A amounts.
                    W診療後期計 = Wj0138 + Wj0148
                    W診療後期計2 = Wj0139 + Wj0149

                    ' Group 160 works under 入力フラグ09. With 1000 and 200, the derived value is 800.
                    Dim Wj0168 As Decimal
                    Wj0168 = If(OdbcDr.Item("tb1_入力フラグ09") = 0, W161 - W165, OdbcDr.Item("tb1_J0168"))
                    Dim Wj0169 As Decimal
                    ' 0.7 is a Double literal, so this factor and the product are computed in
                    ' Double before rounding. The 7 / 10 steps elsewhere stay in Decimal. With
                    ' Wj0168 = 1000 and WRate09 = 0.05, the result is Round(750).
                    Wj0169 = If(OdbcDr.Item("tb1_入力フラグ09") = 0, _common.Round(Wj0168 * (0.7 + WRate09), 0, enmRoundType.ROUND_DOWN), OdbcDr.Item("tb1_J0169"))

                    ' Group 170 works under 入力フラグ10 with the same shape as group 10.
                    Dim Wj0178 As Decimal
                    Wj0178 = If(OdbcDr.Item("tb1_入力フラグ10") = 0, W171 - W175, OdbcDr.Item("tb1_J0178"))
                    Dim Wj0179 As Decimal
                    Wj0179 = If(OdbcDr.Item("tb1_入力フラグ10") = 0, W172 + W177, OdbcDr.Item("tb1_J0179"))

                    ' The 介護 totals likewise combine only two groups.
                    W診療介護再掲計 = Wj0168 + Wj0178
                    W診療介護再掲計2 = Wj0169 + Wj0179

                    ' W分母 and W分子 are the same totals written as J0191 and J0192, so J0193 always
                    ' relates the two stored totals.
                    W分母 = W診療基礎分頭月 + W診療出産月 + W診療後期計 + W診療介護再掲計
                    ' Example: if W分子 comes to 2400 and W分母 to 3000, the ratio written below is
                    ' 0.8.
                    W分子 = W診療基礎分頭月2 + W診療出産月2 + W診療後期計2 + W診療介護再掲計2

                    ' Wsql is reused for the UPDATE text because the select text is no longer
                    ' needed once the reader exists. Every value is joined as text, so Decimals
                    ' appear in their current-culture string form and Refer2 results in whatever
                    ' string form they convert to.
                    Wsql = "UPDATE JISY082 SET "
                    ' J0001 receives the rate used for this row, so the stored rate matches the
                    ' J0139 and J0169 values written with it.
                    Wsql = Wsql & " J0001 =  " & WRate09
                    ' & binds looser than -, so the difference is computed before it is joined to
                    ' the text. For example, 1000 - 200 - 300 - 100 writes 400. The same holds for
                    ' every unparenthesised arithmetic in this SET list.
                    Wsql = Wsql & ",J0013 =  " & W11 - W12 - W15 - W16
                    ' The eighth and ninth values written here are the same locals that went into
                    ' the totals, so each stored pair agrees with the stored subtotals.
                    Wsql = Wsql & ",J0018 =  " & Wj0018
                    Wsql = Wsql & ",J0019 =  " & Wj0019
                    ' These columns are copied straight from JISY08F12A for the same key and take
                    ' no part in any total computed here.
                    Wsql = Wsql & ",J0021 =  " & Refer2("JISY08F12A", "J1501", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    ' J1501 to J1503 go to J0021 to J0023, J1311 to J0024, and J1504 to J1506 to
                    ' J0025 to J0027. The 25 group repeats this layout, while the 35 and 45 groups
                    ' copy five columns and skip the fourth and seventh positions.
                    Wsql = Wsql & ",J0022 =  " & Refer2("JISY08F12A", "J1502", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0023 =  " & Refer2("JISY08F12A", "J1503", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0024 =  " & Refer2("JISY08F12A", "J1311", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0025 =  " & Refer2("JISY08F12A", "J1504", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0026 =  " & Refer2("JISY08F12A", "J1505", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0027 =  " & Refer2("JISY08F12A", "J1506", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    ' The 08 and 09 amounts read earlier are written here without a second lookup.
                    Wsql = Wsql & ",J0028 =  " & W1508
                    Wsql = Wsql & ",J0029 =  " & W1509
                    ' Each group's third column is the first minus the second, fifth and sixth, so
                    ' 1000 - 200 - 100 - 50 writes 650.
                    Wsql = Wsql & ",J0033 =  " & W31 - W32 - W35 - W36
                    Wsql = Wsql & ",J0038 =  " & Wj0038
                    Wsql = Wsql & ",J0039 =  " & Wj0039
                    Wsql = Wsql & ",J0041 =  " & Refer2("JISY08F12A", "J2501", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0042 =  " & Refer2("JISY08F12A", "J2502", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0043 =  " & Refer2("JISY08F12A", "J2503", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0044 =  " & Refer2("JISY08F12A", "J2311", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0045 =  " & Refer2("JISY08F12A", "J2504", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0046 =  " & Refer2("JISY08F12A", "J2505", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0047 =  " & Refer2("JISY08F12A", "J2506", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0048 =  " & W2508
                    Wsql = Wsql & ",J0049 =  " & W2509
                    Wsql = Wsql & ",J0053 =  " & W51 - W52 - W55 - W56
                    Wsql = Wsql & ",J0058 =  " & Wj0058
                    Wsql = Wsql & ",J0059 =  " & Wj0059
                    ' J0061 and J0062 repeat the W診療基礎分頭月 and W診療基礎分頭月2 sums. J0121/J0122,
                    ' J0151/J0152 and J0181/J0182 repeat the other group sums the same way. A
                    ' change to a group's terms has to be made in both places, or the stored
                    ' subtotal will disagree with J0191/J0192 and the ratio.
                    Wsql = Wsql & ",J0061 =  " & Wj0018 + W1508 + Wj0038 + W2508 + Wj0058
                    Wsql = Wsql & ",J0062 =  " & Wj0019 + W1509 + Wj0039 + W2509 + Wj0059
                    ' In groups 70, 90 and 110 the derived ninth value is the second column. When
                    ' the pair is derived, the third column therefore equals the eighth value
                    ' minus the ninth minus the sixth column.
                    Wsql = Wsql & ",J0073 =  " & W71 - W72 - W75 - W76
                    Wsql = Wsql & ",J0078 =  " & Wj0078
                    Wsql = Wsql & ",J0079 =  " & Wj0079
                    ' Only five columns come from the 35 group, and J0084 and J0087 are left
                    ' untouched by this UPDATE.
                    Wsql = Wsql & ",J0081 =  " & Refer2("JISY08F12A", "J3501", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0082 =  " & Refer2("JISY08F12A", "J3502", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0083 =  " & Refer2("JISY08F12A", "J3503", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0085 =  " & Refer2("JISY08F12A", "J3504", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0086 =  " & Refer2("JISY08F12A", "J3505", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0088 =  " & W3508
                    Wsql = Wsql & ",J0089 =  " & W3509
                    Wsql = Wsql & ",J0093 =  " & W91 - W92 - W95 - W96
                    Wsql = Wsql & ",J0098 =  " & Wj0098
                    Wsql = Wsql & ",J0099 =  " & Wj0099
                    Wsql = Wsql & ",J0101 =  " & Refer2("JISY08F12A", "J4501", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0102 =  " & Refer2("JISY08F12A", "J4502", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0103 =  " & Refer2("JISY08F12A", "J4503", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0105 =  " & Refer2("JISY08F12A", "J4504", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0106 =  " & Refer2("JISY08F12A", "J4505", "NENDO = '" & OdbcDr.Item("tb1_NENDO") & "' And TCD = " & OdbcDr.Item("tb1_TCD") & " And HCD = " & OdbcDr.Item("tb1_HCD"), "")
                    Wsql = Wsql & ",J0108 =  " & W4508
                    Wsql = Wsql & ",J0109 =  " & W4509
                    Wsql = Wsql & ",J0113 =  " & W111 - W112 - W115 - W116
                    Wsql = Wsql & ",J0118 =  " & Wj0118
                    Wsql = Wsql & ",J0119 =  " & Wj0119
                    Wsql = Wsql & ",J0121 =  " & Wj0078 + W3508 + Wj0098 + W4508 + Wj0118
                    Wsql = Wsql & ",J0122 =  " & Wj0079 + W3509 + Wj0099 + W4509 + Wj0119
                    ' J0136 is used only in this difference and plays no other part in the
                    ' calculation.
                    Wsql = Wsql & ",J0133 =  " & W131 - W132 - W135 - W136
                    Wsql = Wsql & ",J0138 =  " & Wj0138
                    Wsql = Wsql & ",J0139 =  " & Wj0139
                    Wsql = Wsql & ",J0143 =  " & W141 - W142 - W145 - W146
                    Wsql = Wsql & ",J0148 =  " & Wj0148
                    Wsql = Wsql & ",J0149 =  " & Wj0149
                    ' J0151 and J0152 equal W診療後期計 and W診療後期計2.
                    Wsql = Wsql & ",J0151 =  " & Wj0138 + Wj0148
                    Wsql = Wsql & ",J0152 =  " & Wj0139 + Wj0149
                    Wsql = Wsql & ",J0163 =  " & W161 - W162 - W165 - W166
                    Wsql = Wsql & ",J0168 =  " & Wj0168
                    Wsql = Wsql & ",J0169 =  " & Wj0169
                    Wsql = Wsql & ",J0173 =  " & W171 - W172 - W175 - W176
                    Wsql = Wsql & ",J0178 =  " & Wj0178
                    Wsql = Wsql & ",J0179 =  " & Wj0179
                    Wsql = Wsql & ",J0181 =  " & Wj0168 + Wj0178
                    Wsql = Wsql & ",J0182 =  " & Wj0169 + Wj0179
                    Wsql = Wsql & ",J0191 =  " & W診療基礎分頭月 + W診療出産月 + W診療後期計 + W診療介護再掲計
                    Wsql = Wsql & ",J0192 =  " & W診療基礎分頭月2 + W診療出産月2 + W診療後期計2 + W診療介護再掲計2
                    ' The ratio is J0192 over J0191, rounded to 8 places with mode 0 of
                    ' _common.Round. A zero denominator writes 0 instead of dividing. For example,
                    ' 1500 / 2000 writes 0.75.
                    Wsql = Wsql & ",J0193 =  " & If(W分母 = 0, 0, _common.Round(W分子 / W分母, 8, enmRoundType.ROUND_OFF))
                    ' Each UPDATE targets only the row just read, by its PKSEQ, while the reader
                    ' is still open.
                    Wsql += " where PKSEQ = " & OdbcDr.Item("tb1_PKSEQ") & ";"
                    ' ExecuteSql sends the finished UPDATE for this row. A failure here ends the
                    ' loop, and the UPDATEs for earlier rows have already been issued.
                    _database.ExecuteSql(Wsql)
                Loop
            End If
            ' This line is reached only when every row was read and updated.
            Readflg = True
        Catch ex As Exception
            ' Every failure is rethrown with the method name in front and the original kept as the
            ' inner exception. The function therefore never returns False, and callers see failure
            ' only as this exception.
            Throw New Exception("J07015更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If OdbcDr IsNot Nothing Then
                OdbcDr.Dispose()
            End If
        End Try
        Return Readflg
    End Function

End Class
