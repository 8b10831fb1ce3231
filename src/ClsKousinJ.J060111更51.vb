' Recomputes derived total columns in table JISY07011 for the current fiscal year and prefecture.
' The single function selects the DIV 3 rows of the chosen insurers. For each row it pulls netted
' figures from JISY08K7 through Refer2 under six KBN codes, sums nine-column blocks read from the
' row itself, and writes the results back with one UPDATE per row found by PKSEQ. In the last
' three of the six groups, the combined totals also add a figure read from the matching DIV 4 row
' of JISY07011, so those totals reflect that row as it is stored when this runs. Option Strict Off
' is what lets reader values and Refer2 results be assigned to Decimal variables without explicit
' conversions.
Option Strict Off
Imports System
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses the scope. With 0, the run is limited to the insurer in InsurerNumber. With
    ''' 1, it covers every insurer of the prefecture whose 保険者マスタ row has SEL = 1. Any other value
    ''' matches no row, so nothing is updated and the function still returns True.
    ''' </summary>
    Function J060111更51(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try and set to Nothing, so the Finally block can tell whether
        ' ExecuteSql2 ever handed back a reader.
        Dim dr As OdbcDataReader = Nothing

        ' Set before any work. Every failure leaves through the rethrow in the Catch, so a caller
        ' only ever sees True or an exception, never this False.
        J060111更51 = False
        Dim strSQL As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only by these
        ' aliases. Renaming an alias here means changing the matching dr(...) lookup below as
        ' well.
        strSQL = "select "
        ' PKSEQ is read back only to target the UPDATE at the same row.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"                          'ＰＫ
        strSQL += ",tb1.NENDO as tb1_NENDO"                          '年度W4 
        strSQL += ",tb1.TUKI as tb1_TUKI"                            '月W2 
        ' TCD, HCD and NENDO from each row are reused in every Refer2 filter inside the loop. The
        ' DIV 4 lookups also reuse them, so a row's figures always come from the same year,
        ' prefecture and insurer.
        strSQL += ",tb1.TCD as tb1_TCD"                              '都道府県番号
        strSQL += ",tb1.HCD as tb1_HCD"                              '保険者番号
        strSQL += ",tb1.DIV as tb1_DIV"                              '県４桁区分
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"                        'チェックキー
        ' J1021 and J1031 are not used as inputs. The loop replaces both with values netted from
        ' JISY08K7 under KBN '7111'.
        strSQL += ",tb1.J1021 as tb1_J1021"                          '1021 重症
        strSQL += ",tb1.J1031 as tb1_J1031"                          '1031 その他
        strSQL += ",tb1.J100101 as tb1_J100101"                      '10001 男
        strSQL += ",tb1.J100102 as tb1_J100102"                      '10002 女
        strSQL += ",tb1.J100103 as tb1_J100103"                      '10003 男
        strSQL += ",tb1.J100104 as tb1_J100104"                      '10004 女
        strSQL += ",tb1.J100105 as tb1_J100105"                      '10005 男
        strSQL += ",tb1.J100106 as tb1_J100106"                      '10006 女
        strSQL += ",tb1.J100107 as tb1_J100107"                      '10007 男
        strSQL += ",tb1.J100108 as tb1_J100108"                      '10008 女
        strSQL += ",tb1.J100109 as tb1_J100109"                      '10009
        strSQL += ",tb1.J100201 as tb1_J100201"                      '10011 男
        strSQL += ",tb1.J100202 as tb1_J100202"                      '10012 女
        strSQL += ",tb1.J100203 as tb1_J100203"                      '10013 男
        strSQL += ",tb1.J100204 as tb1_J100204"                      '10014 女
        strSQL += ",tb1.J100205 as tb1_J100205"                      '10015 男
        strSQL += ",tb1.J100206 as tb1_J100206"                      '10016 女
        strSQL += ",tb1.J100207 as tb1_J100207"                      '10017 男
        strSQL += ",tb1.J100208 as tb1_J100208"                      '10018 女
        strSQL += ",tb1.J100209 as tb1_J100209"                      '10019
        strSQL += ",tb1.J100301 as tb1_J100301"                      '10021 男
        strSQL += ",tb1.J100302 as tb1_J100302"                      '10022 女
        strSQL += ",tb1.J100303 as tb1_J100303"                      '10023 男
        strSQL += ",tb1.J100304 as tb1_J100304"                      '10024 女
        strSQL += ",tb1.J100305 as tb1_J100305"                      '10025 男
        strSQL += ",tb1.J100306 as tb1_J100306"                      '10026 女
        strSQL += ",tb1.J100307 as tb1_J100307"                      '10027 男
        strSQL += ",tb1.J100308 as tb1_J100308"                      '10028 女
        strSQL += ",tb1.J100309 as tb1_J100309"                      '10029
        strSQL += ",tb1.J100401 as tb1_J100401"                      '10031 男
        strSQL += ",tb1.J100402 as tb1_J100402"                      '10032 女
        strSQL += ",tb1.J100403 as tb1_J100403"                      '10033 男
        strSQL += ",tb1.J100404 as tb1_J100404"                      '10034 女
        strSQL += ",tb1.J100405 as tb1_J100405"                      '10035 男
        strSQL += ",tb1.J100406 as tb1_J100406"                      '10036 女
        strSQL += ",tb1.J100407 as tb1_J100407"                      '10037 男
        strSQL += ",tb1.J100408 as tb1_J100408"                      '10038 女
        strSQL += ",tb1.J100409 as tb1_J100409"                      '10039
        ' The nine J10410x columns (suffixes 01 to 09) are summed in the loop into J1201.
        strSQL += ",tb1.J104001 as tb1_J104001"                      '10401 男
        strSQL += ",tb1.J104002 as tb1_J104002"                      '10402 女
        strSQL += ",tb1.J104003 as tb1_J104003"                      '10403 男
        strSQL += ",tb1.J104004 as tb1_J104004"                      '10404 女
        strSQL += ",tb1.J104005 as tb1_J104005"                      '10405 男
        strSQL += ",tb1.J104006 as tb1_J104006"                      '10406 女
        strSQL += ",tb1.J104007 as tb1_J104007"                      '10407 男
        strSQL += ",tb1.J104008 as tb1_J104008"                      '10408 女
        strSQL += ",tb1.J104009 as tb1_J104009"                      '10409
        ' The nine J10450x columns further down are summed into J1205 in the same way.
        strSQL += ",tb1.J104101 as tb1_J104101"                      '10411 男
        strSQL += ",tb1.J104102 as tb1_J104102"                      '10412 女
        strSQL += ",tb1.J104103 as tb1_J104103"                      '10413 男
        strSQL += ",tb1.J104104 as tb1_J104104"                      '10414 女
        strSQL += ",tb1.J104105 as tb1_J104105"                      '10415 男
        strSQL += ",tb1.J104106 as tb1_J104106"                      '10416 女
        strSQL += ",tb1.J104107 as tb1_J104107"                      '10417 男
        strSQL += ",tb1.J104108 as tb1_J104108"                      '10418 女
        strSQL += ",tb1.J104109 as tb1_J104109"                      '10419
        strSQL += ",tb1.J104401 as tb1_J104401"                      '10441 男
        strSQL += ",tb1.J104402 as tb1_J104402"                      '10442 女
        strSQL += ",tb1.J104403 as tb1_J104403"                      '10443 男
        strSQL += ",tb1.J104404 as tb1_J104404"                      '10444 女
        strSQL += ",tb1.J104405 as tb1_J104405"                      '10445 男
        strSQL += ",tb1.J104406 as tb1_J104406"                      '10446 女
        strSQL += ",tb1.J104407 as tb1_J104407"                      '10447 男
        strSQL += ",tb1.J104408 as tb1_J104408"                      '10448 女
        strSQL += ",tb1.J104409 as tb1_J104409"                      '10449
        strSQL += ",tb1.J104501 as tb1_J104501"                      '10451 男
        strSQL += ",tb1.J104502 as tb1_J104502"                      '10452 女
        strSQL += ",tb1.J104503 as tb1_J104503"                      '10453 男
        strSQL += ",tb1.J104504 as tb1_J104504"                      '10454 女
        strSQL += ",tb1.J104505 as tb1_J104505"                      '10455 男
        strSQL += ",tb1.J104506 as tb1_J104506"                      '10456 女
        strSQL += ",tb1.J104507 as tb1_J104507"                      '10457 男
        strSQL += ",tb1.J104508 as tb1_J104508"                      '10458 女
        strSQL += ",tb1.J104509 as tb1_J104509"                      '10459
        ' J1201, J1205, J1211 and J1215 are outputs: the loop recomputes all four and overwrites
        ' them in the UPDATE.
        strSQL += ",tb1.J1201 as tb1_J1201"                          '1201 重症
        strSQL += ",tb1.J1205 as tb1_J1205"                          '1205 その他
        strSQL += ",tb1.J1211 as tb1_J1211"                          '1211 新規
        strSQL += ",tb1.J1215 as tb1_J1215"                          '1215 継続
        ' Each later group repeats this layout under a new prefix: 13/15 (KBN 7112), 16/18 (7113),
        ' 20/22 (7211), 23/25 (7212) and 26/28 (7213). In each, xx21/xx31 come from JISY08K7, the
        ' xx41/xx45 blocks are inputs, and the following 01/05/11/15 columns are outputs.
        strSQL += ",tb1.J1321 as tb1_J1321"                          '1321 重症
        strSQL += ",tb1.J1331 as tb1_J1331"                          '1331 その他
        strSQL += ",tb1.J134101 as tb1_J134101"                      '13411 男
        strSQL += ",tb1.J134102 as tb1_J134102"                      '13412 女
        strSQL += ",tb1.J134103 as tb1_J134103"                      '13413 男
        strSQL += ",tb1.J134104 as tb1_J134104"                      '13414 女
        strSQL += ",tb1.J134105 as tb1_J134105"                      '13415 男
        strSQL += ",tb1.J134106 as tb1_J134106"                      '13416 女
        strSQL += ",tb1.J134107 as tb1_J134107"                      '13417 男
        strSQL += ",tb1.J134108 as tb1_J134108"                      '13418 女
        strSQL += ",tb1.J134109 as tb1_J134109"                      '13419
        strSQL += ",tb1.J134501 as tb1_J134501"                      '13451 男
        strSQL += ",tb1.J134502 as tb1_J134502"                      '13452 女
        strSQL += ",tb1.J134503 as tb1_J134503"                      '13453 男
        strSQL += ",tb1.J134504 as tb1_J134504"                      '13454 女
        strSQL += ",tb1.J134505 as tb1_J134505"                      '13455 男
        strSQL += ",tb1.J134506 as tb1_J134506"                      '13456 女
        strSQL += ",tb1.J134507 as tb1_J134507"                      '13457 男
        strSQL += ",tb1.J134508 as tb1_J134508"                      '13458 女
        strSQL += ",tb1.J134509 as tb1_J134509"                      '13459
        strSQL += ",tb1.J1501 as tb1_J1501"                          '1501 重症
        strSQL += ",tb1.J1505 as tb1_J1505"                          '1505 その他
        strSQL += ",tb1.J1511 as tb1_J1511"                          '1511 新規
        strSQL += ",tb1.J1515 as tb1_J1515"                          '1515 継続
        strSQL += ",tb1.J1621 as tb1_J1621"                          '1621 重症
        strSQL += ",tb1.J1631 as tb1_J1631"                          '1631 その他
        strSQL += ",tb1.J164101 as tb1_J164101"                      '16411 男
        strSQL += ",tb1.J164102 as tb1_J164102"                      '16412 女
        strSQL += ",tb1.J164103 as tb1_J164103"                      '16413 男
        strSQL += ",tb1.J164104 as tb1_J164104"                      '16414 女
        strSQL += ",tb1.J164105 as tb1_J164105"                      '16415 男
        strSQL += ",tb1.J164106 as tb1_J164106"                      '16416 女
        strSQL += ",tb1.J164107 as tb1_J164107"                      '16417 男
        strSQL += ",tb1.J164108 as tb1_J164108"                      '16418 女
        strSQL += ",tb1.J164109 as tb1_J164109"                      '16419
        strSQL += ",tb1.J164501 as tb1_J164501"                      '16451 男
        strSQL += ",tb1.J164502 as tb1_J164502"                      '16452 女
        strSQL += ",tb1.J164503 as tb1_J164503"                      '16453 男
        strSQL += ",tb1.J164504 as tb1_J164504"                      '16454 女
        strSQL += ",tb1.J164505 as tb1_J164505"                      '16455 男
        strSQL += ",tb1.J164506 as tb1_J164506"                      '16456 女
        strSQL += ",tb1.J164507 as tb1_J164507"                      '16457 男
        strSQL += ",tb1.J164508 as tb1_J164508"                      '16458 女
        strSQL += ",tb1.J164509 as tb1_J164509"                      '16459
        strSQL += ",tb1.J1801 as tb1_J1801"                          '1801 重症
        strSQL += ",tb1.J1805 as tb1_J1805"                          '1805 その他
        strSQL += ",tb1.J1811 as tb1_J1811"                          '1811 新規
        strSQL += ",tb1.J1815 as tb1_J1815"                          '1815 継続
        ' From the 20 prefix on, the output totals ending in 11 and 15 also take a value from the
        ' DIV 4 row, unlike the first three groups.
        strSQL += ",tb1.J2021 as tb1_J2021"                          '2021 重症
        strSQL += ",tb1.J2031 as tb1_J2031"                          '2031 その他
        strSQL += ",tb1.J200101 as tb1_J200101"                      '20001 男
        strSQL += ",tb1.J200102 as tb1_J200102"                      '20002 女
        strSQL += ",tb1.J200103 as tb1_J200103"                      '20003 男
        strSQL += ",tb1.J200104 as tb1_J200104"                      '20004 女
        strSQL += ",tb1.J200105 as tb1_J200105"                      '20005 男
        strSQL += ",tb1.J200106 as tb1_J200106"                      '20006 女
        strSQL += ",tb1.J200107 as tb1_J200107"                      '20007 男
        strSQL += ",tb1.J200108 as tb1_J200108"                      '20008 女
        strSQL += ",tb1.J200109 as tb1_J200109"                      '20009
        strSQL += ",tb1.J200201 as tb1_J200201"                      '20011 男
        strSQL += ",tb1.J200202 as tb1_J200202"                      '20012 女
        strSQL += ",tb1.J200203 as tb1_J200203"                      '20013 男
        strSQL += ",tb1.J200204 as tb1_J200204"                      '20014 女
        strSQL += ",tb1.J200205 as tb1_J200205"                      '20015 男
        strSQL += ",tb1.J200206 as tb1_J200206"                      '20016 女
        strSQL += ",tb1.J200207 as tb1_J200207"                      '20017 男
        strSQL += ",tb1.J200208 as tb1_J200208"                      '20018 女
        strSQL += ",tb1.J200209 as tb1_J200209"                      '20019
        strSQL += ",tb1.J200301 as tb1_J200301"                      '20021 男
        strSQL += ",tb1.J200302 as tb1_J200302"                      '20022 女
        strSQL += ",tb1.J200303 as tb1_J200303"                      '20023 男
        strSQL += ",tb1.J200304 as tb1_J200304"                      '20024 女
        strSQL += ",tb1.J200305 as tb1_J200305"                      '20025 男
        strSQL += ",tb1.J200306 as tb1_J200306"                      '20026 女
        strSQL += ",tb1.J200307 as tb1_J200307"                      '20027 男
        strSQL += ",tb1.J200308 as tb1_J200308"                      '20028 女
        strSQL += ",tb1.J200309 as tb1_J200309"                      '20029
        strSQL += ",tb1.J200401 as tb1_J200401"                      '20031 男
        strSQL += ",tb1.J200402 as tb1_J200402"                      '20032 女
        strSQL += ",tb1.J200403 as tb1_J200403"                      '20033 男
        strSQL += ",tb1.J200404 as tb1_J200404"                      '20034 女
        strSQL += ",tb1.J200405 as tb1_J200405"                      '20035 男
        strSQL += ",tb1.J200406 as tb1_J200406"                      '20036 女
        strSQL += ",tb1.J200407 as tb1_J200407"                      '20037 男
        strSQL += ",tb1.J200408 as tb1_J200408"                      '20038 女
        strSQL += ",tb1.J200409 as tb1_J200409"                      '20039
        strSQL += ",tb1.J204001 as tb1_J204001"                      '20401 男
        strSQL += ",tb1.J204002 as tb1_J204002"                      '20402 女
        strSQL += ",tb1.J204003 as tb1_J204003"                      '20403 男
        strSQL += ",tb1.J204004 as tb1_J204004"                      '20404 女
        strSQL += ",tb1.J204005 as tb1_J204005"                      '20405 男
        strSQL += ",tb1.J204006 as tb1_J204006"                      '20406 女
        strSQL += ",tb1.J204007 as tb1_J204007"                      '20407 男
        strSQL += ",tb1.J204008 as tb1_J204008"                      '20408 女
        strSQL += ",tb1.J204009 as tb1_J204009"                      '20409
        strSQL += ",tb1.J204101 as tb1_J204101"                      '20411 男
        strSQL += ",tb1.J204102 as tb1_J204102"                      '20412 女
        strSQL += ",tb1.J204103 as tb1_J204103"                      '20413 男
        strSQL += ",tb1.J204104 as tb1_J204104"                      '20414 女
        strSQL += ",tb1.J204105 as tb1_J204105"                      '20415 男
        strSQL += ",tb1.J204106 as tb1_J204106"                      '20416 女
        strSQL += ",tb1.J204107 as tb1_J204107"                      '20417 男
        strSQL += ",tb1.J204108 as tb1_J204108"                      '20418 女
        strSQL += ",tb1.J204109 as tb1_J204109"                      '20419
        strSQL += ",tb1.J204401 as tb1_J204401"                      '20441 男
        strSQL += ",tb1.J204402 as tb1_J204402"                      '20442 女
        strSQL += ",tb1.J204403 as tb1_J204403"                      '20443 男
        strSQL += ",tb1.J204404 as tb1_J204404"                      '20444 女
        strSQL += ",tb1.J204405 as tb1_J204405"                      '20445 男
        strSQL += ",tb1.J204406 as tb1_J204406"                      '20446 女
        strSQL += ",tb1.J204407 as tb1_J204407"                      '20447 男
        strSQL += ",tb1.J204408 as tb1_J204408"                      '20448 女
        strSQL += ",tb1.J204409 as tb1_J204409"                      '20449
        strSQL += ",tb1.J204501 as tb1_J204501"                      '20451 男
        strSQL += ",tb1.J204502 as tb1_J204502"                      '20452 女
        strSQL += ",tb1.J204503 as tb1_J204503"                      '20453 男
        strSQL += ",tb1.J204504 as tb1_J204504"                      '20454 女
        strSQL += ",tb1.J204505 as tb1_J204505"                      '20455 男
        strSQL += ",tb1.J204506 as tb1_J204506"                      '20456 女
        strSQL += ",tb1.J204507 as tb1_J204507"                      '20457 男
        strSQL += ",tb1.J204508 as tb1_J204508"                      '20458 女
        strSQL += ",tb1.J204509 as tb1_J204509"                      '20459
        strSQL += ",tb1.J2201 as tb1_J2201"                          '2201 重症
        strSQL += ",tb1.J2205 as tb1_J2205"                          '2205 その他
        strSQL += ",tb1.J2211 as tb1_J2211"                          '2211 新規
        strSQL += ",tb1.J2215 as tb1_J2215"                          '2215 継続
        strSQL += ",tb1.J2321 as tb1_J2321"                          '2321 重症
        strSQL += ",tb1.J2331 as tb1_J2331"                          '2331 その他
        strSQL += ",tb1.J234101 as tb1_J234101"                      '23411 男
        strSQL += ",tb1.J234102 as tb1_J234102"                      '23412 女
        strSQL += ",tb1.J234103 as tb1_J234103"                      '23413 男
        strSQL += ",tb1.J234104 as tb1_J234104"                      '23414 女
        strSQL += ",tb1.J234105 as tb1_J234105"                      '23415 男
        strSQL += ",tb1.J234106 as tb1_J234106"                      '23416 女
        strSQL += ",tb1.J234107 as tb1_J234107"                      '23417 男
        strSQL += ",tb1.J234108 as tb1_J234108"                      '23418 女
        strSQL += ",tb1.J234109 as tb1_J234109"                      '23419
        strSQL += ",tb1.J234501 as tb1_J234501"                      '23451 男
        strSQL += ",tb1.J234502 as tb1_J234502"                      '23452 女
        strSQL += ",tb1.J234503 as tb1_J234503"                      '23453 男
        strSQL += ",tb1.J234504 as tb1_J234504"                      '23454 女
        strSQL += ",tb1.J234505 as tb1_J234505"                      '23455 男
        strSQL += ",tb1.J234506 as tb1_J234506"                      '23456 女
        strSQL += ",tb1.J234507 as tb1_J234507"                      '23457 男
        strSQL += ",tb1.J234508 as tb1_J234508"                      '23458 女
        strSQL += ",tb1.J234509 as tb1_J234509"                      '23459
        strSQL += ",tb1.J2501 as tb1_J2501"                          '2501 重症
        strSQL += ",tb1.J2505 as tb1_J2505"                          '2505 その他
        strSQL += ",tb1.J2511 as tb1_J2511"                          '2511 新規
        strSQL += ",tb1.J2515 as tb1_J2515"                          '2515 継続
        strSQL += ",tb1.J2621 as tb1_J2621"                          '2621 重症
        strSQL += ",tb1.J2631 as tb1_J2631"                          '2631 その他
        strSQL += ",tb1.J264101 as tb1_J264101"                      '26411 男
        strSQL += ",tb1.J264102 as tb1_J264102"                      '26412 女
        strSQL += ",tb1.J264103 as tb1_J264103"                      '26413 男
        strSQL += ",tb1.J264104 as tb1_J264104"                      '26414 女
        strSQL += ",tb1.J264105 as tb1_J264105"                      '26415 男
        strSQL += ",tb1.J264106 as tb1_J264106"                      '26416 女
        strSQL += ",tb1.J264107 as tb1_J264107"                      '26417 男
        strSQL += ",tb1.J264108 as tb1_J264108"                      '26418 女
        strSQL += ",tb1.J264109 as tb1_J264109"                      '26419
        strSQL += ",tb1.J264501 as tb1_J264501"                      '26451 男
        strSQL += ",tb1.J264502 as tb1_J264502"                      '26452 女
        strSQL += ",tb1.J264503 as tb1_J264503"                      '26453 男
        strSQL += ",tb1.J264504 as tb1_J264504"                      '26454 女
        strSQL += ",tb1.J264505 as tb1_J264505"                      '26455 男
        strSQL += ",tb1.J264506 as tb1_J264506"                      '26456 女
        strSQL += ",tb1.J264507 as tb1_J264507"                      '26457 男
        strSQL += ",tb1.J264508 as tb1_J264508"                      '26458 女
        strSQL += ",tb1.J264509 as tb1_J264509"                      '26459
        strSQL += ",tb1.J2801 as tb1_J2801"                          '2801 重症
        strSQL += ",tb1.J2805 as tb1_J2805"                          '2805 その他
        strSQL += ",tb1.J2811 as tb1_J2811"                          '2811 新規
        strSQL += ",tb1.J2815 as tb1_J2815"                          '2815 継続
        ' Only JISY07011 is read by this query; the JISY08K7 figures are fetched per row through
        ' Refer2 inside the loop.
        strSQL += " from JISY07011 as tb1"

        ' FiscalYear goes in quoted as text, while PrefectureNumber, InsurerNumber and gikbn1 go
        ' in as bare numbers. The OR picks the scope: with gikbn1 = 0 only HCD equal to
        ' InsurerNumber qualifies, and with gikbn1 = 1 any HCD whose 保険者マスタ entry under the same
        ' TCD has SEL = 1. The HCD range 300 to 887 applies on top of both, so gikbn1 = 0 with
        ' InsurerNumber 200 selects nothing. DIV = 03 compares as the number 3.
        strSQL += " " & " where tb1.NENDO =  '" & FiscalYear & "' " &
        " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
        " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " &
        " and   " & gikbn1.ToString & " = 0) or ( " &
        "(select SEL from 保険者マスタ where  TCD = tb1.TCD  " &
        " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  " &
        " and  tb1.HCD between 300 and 887 " &
        " and  tb1.DIV = 03 "

        ' The query, the loop and every UPDATE sit in one Try, so a failure on any row stops the
        ' loop. Nothing in this function undoes rows already updated before that point.
        Try
            ' ExecuteSql2 returns an open OdbcDataReader over the selection. It stays open for the
            ' whole loop while ExecuteSql sends the per-row updates.
            dr = _database.ExecuteSql2(strSQL)
            Dim upSql As String

            ' With no matching rows the loop is skipped and the function still reports success.
            If dr.HasRows Then
                ' Each row costs twelve Refer2 lookups on JISY08K7, six more on JISY07011 while
                ' the UPDATE is built, and one UPDATE. Run time therefore grows with the number of
                ' selected rows.
                While dr.Read
                    Dim wnen As Date = dr("tb1_NENDO")

                    '重症(0・7・17)
                    Dim wj1021 As Decimal
                    ' Refer2 is given a table, a column expression and a filter. This expression
                    ' nets three column pairs: J0011 minus J0015, J0071 minus J0075, and J0171
                    ' minus J0175. The filter matches the current row's NENDO (quoted), TCD and
                    ' HCD plus KBN '7111'. The five later calls with the same expression change
                    ' only the KBN.
                    wj1021 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7111'", "")

                    'その他(1・3・9・11・16)
                    Dim wj1031 As Decimal
                    ' Same filter as wj1021, but the expression nets five pairs: J0031/J0035,
                    ' J0051/J0055, J0091/J0095, J0111/J0115 and J0161/J0165. Every later xx31
                    ' value uses this same expression.
                    wj1031 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7111'", "")

                    '重症
                    Dim wtemp_J104101 As Decimal
                    Dim wtemp_J104102 As Decimal
                    Dim wtemp_J104103 As Decimal
                    Dim wtemp_J104104 As Decimal
                    Dim wtemp_J104105 As Decimal
                    Dim wtemp_J104106 As Decimal
                    Dim wtemp_J104107 As Decimal
                    Dim wtemp_J104108 As Decimal
                    Dim wtemp_J104109 As Decimal
                    Dim wtemp_J104501 As Decimal
                    Dim wtemp_J104502 As Decimal
                    Dim wtemp_J104503 As Decimal
                    Dim wtemp_J104504 As Decimal
                    Dim wtemp_J104505 As Decimal
                    Dim wtemp_J104506 As Decimal
                    Dim wtemp_J104507 As Decimal
                    Dim wtemp_J104508 As Decimal
                    Dim wtemp_J104509 As Decimal

                    ' Each dr(...) value is converted implicitly to Decimal. A NULL arrives as
                    ' DBNull, which does not convert to Decimal, so a NULL in any input column
                    ' raises and ends the run through the Catch.
                    wtemp_J104101 = dr("tb1_J104101")
                    wtemp_J104102 = dr("tb1_J104102")
                    wtemp_J104103 = dr("tb1_J104103")
                    wtemp_J104104 = dr("tb1_J104104")
                    wtemp_J104105 = dr("tb1_J104105")
                    wtemp_J104106 = dr("tb1_J104106")
                    wtemp_J104107 = dr("tb1_J104107")
                    wtemp_J104108 = dr("tb1_J104108")
                    wtemp_J104109 = dr("tb1_J104109")
                    wtemp_J104501 = dr("tb1_J104501")
                    wtemp_J104502 = dr("tb1_J104502")
                    wtemp_J104503 = dr("tb1_J104503")
                    wtemp_J104504 = dr("tb1_J104504")
                    wtemp_J104505 = dr("tb1_J104505")
                    wtemp_J104506 = dr("tb1_J104506")
                    wtemp_J104507 = dr("tb1_J104507")
                    wtemp_J104508 = dr("tb1_J104508")
                    wtemp_J104509 = dr("tb1_J104509")

                    'その他'
                    Dim wtemp_J1201 As Decimal
                    Dim wtemp_J1205 As Decimal
                    ' J1201 is the plain sum of the nine J10410x values, and J1205 the sum of the
                    ' nine J10450x values. For example, inputs 1 through 9 give J1201 = 45.
                    wtemp_J1201 = wtemp_J104101 + wtemp_J104102 + wtemp_J104103 + wtemp_J104104 + wtemp_J104105 + wtemp_J104106 + wtemp_J104107 + wtemp_J104108 + wtemp_J104109
                    wtemp_J1205 = wtemp_J104501 + wtemp_J104502 + wtemp_J104503 + wtemp_J104504 + wtemp_J104505 + wtemp_J104506 + wtemp_J104507 + wtemp_J104508 + wtemp_J104509


                    ''''■２４年４月より追加項目
                    '重症
                    Dim wJ1321 As Decimal
                    ' Second group: the same netting expression as wj1021, now filtered on KBN
                    ' '7112'. Its result is stored as J1321.
                    wJ1321 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7112'", "")

                    'その他
                    Dim wJ1331 As Decimal
                    ' Same five-pair expression as wj1031, with KBN '7112'; stored as J1331.
                    wJ1331 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7112'", "")



                    '重症
                    Dim wtemp_J134101 As Decimal
                    Dim wtemp_J134102 As Decimal
                    Dim wtemp_J134103 As Decimal
                    Dim wtemp_J134104 As Decimal
                    Dim wtemp_J134105 As Decimal
                    Dim wtemp_J134106 As Decimal
                    Dim wtemp_J134107 As Decimal
                    Dim wtemp_J134108 As Decimal
                    Dim wtemp_J134109 As Decimal

                    Dim wtemp_J134501 As Decimal
                    Dim wtemp_J134502 As Decimal
                    Dim wtemp_J134503 As Decimal
                    Dim wtemp_J134504 As Decimal
                    Dim wtemp_J134505 As Decimal
                    Dim wtemp_J134506 As Decimal
                    Dim wtemp_J134507 As Decimal
                    Dim wtemp_J134508 As Decimal
                    Dim wtemp_J134509 As Decimal
                    ' The J1341 and J1345 blocks feed J1501 and J1505, just as the J1041 and J1045
                    ' blocks feed J1201 and J1205.
                    wtemp_J134101 = dr("tb1_J134101")
                    wtemp_J134102 = dr("tb1_J134102")
                    wtemp_J134103 = dr("tb1_J134103")
                    wtemp_J134104 = dr("tb1_J134104")
                    wtemp_J134105 = dr("tb1_J134105")
                    wtemp_J134106 = dr("tb1_J134106")
                    wtemp_J134107 = dr("tb1_J134107")
                    wtemp_J134108 = dr("tb1_J134108")
                    wtemp_J134109 = dr("tb1_J134109")

                    wtemp_J134501 = dr("tb1_J134501")
                    wtemp_J134502 = dr("tb1_J134502")
                    wtemp_J134503 = dr("tb1_J134503")
                    wtemp_J134504 = dr("tb1_J134504")
                    wtemp_J134505 = dr("tb1_J134505")
                    wtemp_J134506 = dr("tb1_J134506")
                    wtemp_J134507 = dr("tb1_J134507")
                    wtemp_J134508 = dr("tb1_J134508")
                    wtemp_J134509 = dr("tb1_J134509")

                    'その他
                    Dim wtemp_J1501 As Decimal
                    Dim wtemp_J1505 As Decimal
                    ' J1501 sums the nine J13410x values and J1505 the nine J13450x values.
                    wtemp_J1501 = wtemp_J134101 + wtemp_J134102 + wtemp_J134103 + wtemp_J134104 + wtemp_J134105 + wtemp_J134106 + wtemp_J134107 + wtemp_J134108 + wtemp_J134109
                    wtemp_J1505 = wtemp_J134501 + wtemp_J134502 + wtemp_J134503 + wtemp_J134504 + wtemp_J134505 + wtemp_J134506 + wtemp_J134507 + wtemp_J134508 + wtemp_J134509


                    '''■２４年１月より追加項目
                    '重症
                    Dim wJ1621 As Decimal
                    ' Third group: KBN '7113' drives J1621/J1631 and the J1801 to J1815 outputs.
                    wJ1621 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7113'", "")

                    'その他
                    Dim wJ1631 As Decimal
                    wJ1631 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7113'", "")


                    '重症
                    Dim wtemp_J164101 As Decimal
                    Dim wtemp_J164102 As Decimal
                    Dim wtemp_J164103 As Decimal
                    Dim wtemp_J164104 As Decimal
                    Dim wtemp_J164105 As Decimal
                    Dim wtemp_J164106 As Decimal
                    Dim wtemp_J164107 As Decimal
                    Dim wtemp_J164108 As Decimal
                    Dim wtemp_J164109 As Decimal

                    Dim wtemp_J164501 As Decimal
                    Dim wtemp_J164502 As Decimal
                    Dim wtemp_J164503 As Decimal
                    Dim wtemp_J164504 As Decimal
                    Dim wtemp_J164505 As Decimal
                    Dim wtemp_J164506 As Decimal
                    Dim wtemp_J164507 As Decimal
                    Dim wtemp_J164508 As Decimal
                    Dim wtemp_J164509 As Decimal
                    ' Inputs for J1801 and J1805. The same DBNull rule applies to these columns as
                    ' to the first block.
                    wtemp_J164101 = dr("tb1_J164101")
                    wtemp_J164102 = dr("tb1_J164102")
                    wtemp_J164103 = dr("tb1_J164103")
                    wtemp_J164104 = dr("tb1_J164104")
                    wtemp_J164105 = dr("tb1_J164105")
                    wtemp_J164106 = dr("tb1_J164106")
                    wtemp_J164107 = dr("tb1_J164107")
                    wtemp_J164108 = dr("tb1_J164108")
                    wtemp_J164109 = dr("tb1_J164109")

                    wtemp_J164501 = dr("tb1_J164501")
                    wtemp_J164502 = dr("tb1_J164502")
                    wtemp_J164503 = dr("tb1_J164503")
                    wtemp_J164504 = dr("tb1_J164504")
                    wtemp_J164505 = dr("tb1_J164505")
                    wtemp_J164506 = dr("tb1_J164506")
                    wtemp_J164507 = dr("tb1_J164507")
                    wtemp_J164508 = dr("tb1_J164508")
                    wtemp_J164509 = dr("tb1_J164509")

                    'その他
                    Dim wtemp_J1801 As Decimal
                    Dim wtemp_J1805 As Decimal
                    ' J1801 sums the J16410x block and J1805 the J16450x block.
                    wtemp_J1801 = wtemp_J164101 + wtemp_J164102 + wtemp_J164103 + wtemp_J164104 + wtemp_J164105 + wtemp_J164106 + wtemp_J164107 + wtemp_J164108 + wtemp_J164109
                    wtemp_J1805 = wtemp_J164501 + wtemp_J164502 + wtemp_J164503 + wtemp_J164504 + wtemp_J164505 + wtemp_J164506 + wtemp_J164507 + wtemp_J164508 + wtemp_J164509


                    'H24.4より追加
                    '重症
                    Dim wJ2021 As Decimal
                    ' Fourth group: KBN '7211'. This is the first group whose combined totals also
                    ' include a figure from the DIV 4 row.
                    wJ2021 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7211'", "")

                    'その他
                    Dim wJ2031 As Decimal
                    ' Five-pair expression with KBN '7211'; stored as J2031 and added into J2211
                    ' and J2215.
                    wJ2031 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7211'", "")

                    '重症
                    Dim wtemp_J204101 As Decimal
                    Dim wtemp_J204102 As Decimal
                    Dim wtemp_J204103 As Decimal
                    Dim wtemp_J204104 As Decimal
                    Dim wtemp_J204105 As Decimal
                    Dim wtemp_J204106 As Decimal
                    Dim wtemp_J204107 As Decimal
                    Dim wtemp_J204108 As Decimal
                    Dim wtemp_J204109 As Decimal

                    Dim wtemp_J204501 As Decimal
                    Dim wtemp_J204502 As Decimal
                    Dim wtemp_J204503 As Decimal
                    Dim wtemp_J204504 As Decimal
                    Dim wtemp_J204505 As Decimal
                    Dim wtemp_J204506 As Decimal
                    Dim wtemp_J204507 As Decimal
                    Dim wtemp_J204508 As Decimal
                    Dim wtemp_J204509 As Decimal
                    ' Inputs for J2201 and J2205 of this DIV 3 row.
                    wtemp_J204101 = dr("tb1_J204101")
                    wtemp_J204102 = dr("tb1_J204102")
                    wtemp_J204103 = dr("tb1_J204103")
                    wtemp_J204104 = dr("tb1_J204104")
                    wtemp_J204105 = dr("tb1_J204105")
                    wtemp_J204106 = dr("tb1_J204106")
                    wtemp_J204107 = dr("tb1_J204107")
                    wtemp_J204108 = dr("tb1_J204108")
                    wtemp_J204109 = dr("tb1_J204109")

                    wtemp_J204501 = dr("tb1_J204501")
                    wtemp_J204502 = dr("tb1_J204502")
                    wtemp_J204503 = dr("tb1_J204503")
                    wtemp_J204504 = dr("tb1_J204504")
                    wtemp_J204505 = dr("tb1_J204505")
                    wtemp_J204506 = dr("tb1_J204506")
                    wtemp_J204507 = dr("tb1_J204507")
                    wtemp_J204508 = dr("tb1_J204508")
                    wtemp_J204509 = dr("tb1_J204509")

                    'その他
                    Dim wtemp_J2201 As Decimal
                    Dim wtemp_J2205 As Decimal
                    ' J2201 and J2205 hold only this row's block sums. The DIV 4 row's J2201 and
                    ' J2205 are added only into J2211 and J2215, never into these two columns.
                    wtemp_J2201 = wtemp_J204101 + wtemp_J204102 + wtemp_J204103 + wtemp_J204104 + wtemp_J204105 + wtemp_J204106 + wtemp_J204107 + wtemp_J204108 + wtemp_J204109
                    wtemp_J2205 = wtemp_J204501 + wtemp_J204502 + wtemp_J204503 + wtemp_J204504 + wtemp_J204505 + wtemp_J204506 + wtemp_J204507 + wtemp_J204508 + wtemp_J204509

                    'H24.7より追加
                    '重症
                    Dim wJ2321 As Decimal
                    ' Fifth group: KBN '7212' for J2321 and J2331.
                    wJ2321 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7212'", "")

                    'その他
                    Dim wJ2331 As Decimal
                    ' Five-pair expression with KBN '7212'; stored as J2331.
                    wJ2331 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7212'", "")


                    '重症
                    Dim wtemp_J234101 As Decimal
                    Dim wtemp_J234102 As Decimal
                    Dim wtemp_J234103 As Decimal
                    Dim wtemp_J234104 As Decimal
                    Dim wtemp_J234105 As Decimal
                    Dim wtemp_J234106 As Decimal
                    Dim wtemp_J234107 As Decimal
                    Dim wtemp_J234108 As Decimal
                    Dim wtemp_J234109 As Decimal

                    Dim wtemp_J234501 As Decimal
                    Dim wtemp_J234502 As Decimal
                    Dim wtemp_J234503 As Decimal
                    Dim wtemp_J234504 As Decimal
                    Dim wtemp_J234505 As Decimal
                    Dim wtemp_J234506 As Decimal
                    Dim wtemp_J234507 As Decimal
                    Dim wtemp_J234508 As Decimal
                    Dim wtemp_J234509 As Decimal
                    ' Inputs for J2501 and J2505.
                    wtemp_J234101 = dr("tb1_J234101")
                    wtemp_J234102 = dr("tb1_J234102")
                    wtemp_J234103 = dr("tb1_J234103")
                    wtemp_J234104 = dr("tb1_J234104")
                    wtemp_J234105 = dr("tb1_J234105")
                    wtemp_J234106 = dr("tb1_J234106")
                    wtemp_J234107 = dr("tb1_J234107")
                    wtemp_J234108 = dr("tb1_J234108")
                    wtemp_J234109 = dr("tb1_J234109")

                    wtemp_J234501 = dr("tb1_J234501")
                    wtemp_J234502 = dr("tb1_J234502")
                    wtemp_J234503 = dr("tb1_J234503")
                    wtemp_J234504 = dr("tb1_J234504")
                    wtemp_J234505 = dr("tb1_J234505")
                    wtemp_J234506 = dr("tb1_J234506")
                    wtemp_J234507 = dr("tb1_J234507")
                    wtemp_J234508 = dr("tb1_J234508")
                    wtemp_J234509 = dr("tb1_J234509")

                    'その他
                    Dim wtemp_J2501 As Decimal
                    Dim wtemp_J2505 As Decimal
                    ' J2501 sums the J23410x block and J2505 the J23450x block.
                    wtemp_J2501 = wtemp_J234101 + wtemp_J234102 + wtemp_J234103 + wtemp_J234104 + wtemp_J234105 + wtemp_J234106 + wtemp_J234107 + wtemp_J234108 + wtemp_J234109
                    wtemp_J2505 = wtemp_J234501 + wtemp_J234502 + wtemp_J234503 + wtemp_J234504 + wtemp_J234505 + wtemp_J234506 + wtemp_J234507 + wtemp_J234508 + wtemp_J234509


                    'H25.1より追加
                    '重症
                    Dim wJ2621 As Decimal
                    ' Sixth group: KBN '7213' for J2621 and J2631.
                    wJ2621 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7213'", "")

                    'その他
                    Dim wJ2631 As Decimal
                    ' Five-pair expression with KBN '7213'; stored as J2631.
                    wJ2631 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7213'", "")

                    '重症
                    Dim wtemp_J264101 As Decimal
                    Dim wtemp_J264102 As Decimal
                    Dim wtemp_J264103 As Decimal
                    Dim wtemp_J264104 As Decimal
                    Dim wtemp_J264105 As Decimal
                    Dim wtemp_J264106 As Decimal
                    Dim wtemp_J264107 As Decimal
                    Dim wtemp_J264108 As Decimal
                    Dim wtemp_J264109 As Decimal

                    Dim wtemp_J264501 As Decimal
                    Dim wtemp_J264502 As Decimal
                    Dim wtemp_J264503 As Decimal
                    Dim wtemp_J264504 As Decimal
                    Dim wtemp_J264505 As Decimal
                    Dim wtemp_J264506 As Decimal
                    Dim wtemp_J264507 As Decimal
                    Dim wtemp_J264508 As Decimal
                    Dim wtemp_J264509 As Decimal

                    ' Inputs for J2801 and J2805.
                    wtemp_J264101 = dr("tb1_J264101")
                    wtemp_J264102 = dr("tb1_J264102")
                    wtemp_J264103 = dr("tb1_J264103")
                    wtemp_J264104 = dr("tb1_J264104")
                    wtemp_J264105 = dr("tb1_J264105")
                    wtemp_J264106 = dr("tb1_J264106")
                    wtemp_J264107 = dr("tb1_J264107")
                    wtemp_J264108 = dr("tb1_J264108")
                    wtemp_J264109 = dr("tb1_J264109")

                    wtemp_J264501 = dr("tb1_J264501")
                    wtemp_J264502 = dr("tb1_J264502")
                    wtemp_J264503 = dr("tb1_J264503")
                    wtemp_J264504 = dr("tb1_J264504")
                    wtemp_J264505 = dr("tb1_J264505")
                    wtemp_J264506 = dr("tb1_J264506")
                    wtemp_J264507 = dr("tb1_J264507")
                    wtemp_J264508 = dr("tb1_J264508")
                    wtemp_J264509 = dr("tb1_J264509")

                    'その他
                    Dim wtemp_J2801 As Decimal
                    Dim wtemp_J2805 As Decimal
                    ' J2801 sums the J26410x block and J2805 the J26450x block.
                    wtemp_J2801 = wtemp_J264101 + wtemp_J264102 + wtemp_J264103 + wtemp_J264104 + wtemp_J264105 + wtemp_J264106 + wtemp_J264107 + wtemp_J264108 + wtemp_J264109
                    wtemp_J2805 = wtemp_J264501 + wtemp_J264502 + wtemp_J264503 + wtemp_J264504 + wtemp_J264505 + wtemp_J264506 + wtemp_J264507 + wtemp_J264508 + wtemp_J264509


                    ' The statement first writes NENDO, TCD, HCD, DIV and CHKKEY back with the
                    ' values just read, so those stay as they were. It then sets the 36 computed
                    ' columns, six per group.
                    upSql = "UPDATE JISY07011 SET "
                    ' NENDO and CHKKEY are written as quoted text; TCD, HCD and DIV go in as the
                    ' bare values from the reader.
                    upSql += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    upSql += ",TCD =  " & dr("tb1_TCD")
                    upSql += ",HCD =  " & dr("tb1_HCD")
                    upSql += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays one SQL string
                    ' literal. For example, A'B is written as 'A''B'.
                    upSql += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The Decimal results are concatenated into the statement as text, in the same
                    ' order as the groups above.
                    upSql += ",J1021 =  " & wj1021
                    upSql += ",J1031 =  " & wj1031
                    upSql += ",J1201 =  " & wtemp_J1201
                    upSql += ",J1205 =  " & wtemp_J1205
                    ' J1211 adds both JISY08K7 figures to the J1041 block sum, and J1215 adds the
                    ' same two figures to the J1045 block sum. With wj1021 = 10, wj1031 = 5, J1201
                    ' = 45 and J1205 = 20, J1211 becomes 60 and J1215 becomes 35.
                    upSql += ",J1211 =  " & (wj1021 + wj1031 + wtemp_J1201)
                    upSql += ",J1215 =  " & (wj1021 + wj1031 + wtemp_J1205)

                    ' The second group stores its two JISY08K7 figures and two block sums the same
                    ' way.
                    upSql += ",J1321 =  " & wJ1321
                    upSql += ",J1331 =  " & wJ1331
                    upSql += ",J1501 =  " & wtemp_J1501
                    upSql += ",J1505 =  " & wtemp_J1505
                    ' Built like J1211 and J1215: for example, wJ1321 = 3, wJ1331 = 1 and J1501 =
                    ' 6 give J1511 = 10.
                    upSql += ",J1511 =  " & (wJ1321 + wJ1331 + wtemp_J1501)
                    upSql += ",J1515 =  " & (wJ1321 + wJ1331 + wtemp_J1505)


                    ' The third group follows the same pattern as the first two.
                    upSql += ",J1621 =  " & wJ1621
                    upSql += ",J1631 =  " & wJ1631
                    upSql += ",J1801 =  " & wtemp_J1801
                    upSql += ",J1805 =  " & wtemp_J1805
                    ' J1811 and J1815 add wJ1621 and wJ1631 to the J1801 and J1805 sums
                    ' respectively.
                    upSql += ",J1811 =  " & (wJ1621 + wJ1631 + wtemp_J1801)
                    upSql += ",J1815 =  " & (wJ1621 + wJ1631 + wtemp_J1805)

                    ' The fourth group's plain columns take only this row's own figures.
                    upSql += ",J2021 =  " & wJ2021
                    upSql += ",J2031 =  " & wJ2031
                    upSql += ",J2201 =  " & wtemp_J2201
                    upSql += ",J2205 =  " & wtemp_J2205
                    ' This total also adds J2201 read through Refer2 from the DIV 4 row with the
                    ' same NENDO, TCD and HCD. That value is whatever the DIV 4 row holds right
                    ' now, so it is current only if that row was brought up to date before this
                    ' runs. Example: wJ2021 = 4, wJ2031 = 2, wtemp_J2201 = 30 and a DIV 4 J2201 of
                    ' 12 give J2211 = 48.
                    upSql += ",J2211 =  " & (wJ2021 + wJ2031 + wtemp_J2201 + Refer2("JISY07011", "J2201", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "04", ""))
                    ' Same as J2211, but with the J2045 block sum and the DIV 4 row's J2205.
                    upSql += ",J2215 =  " & (wJ2021 + wJ2031 + wtemp_J2205 + Refer2("JISY07011", "J2205", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "04", ""))

                    ' The fifth group follows the pattern of the fourth, including the DIV 4
                    ' lookups.
                    upSql += ",J2321 =  " & wJ2321
                    upSql += ",J2331 =  " & wJ2331
                    upSql += ",J2501 =  " & wtemp_J2501
                    upSql += ",J2505 =  " & wtemp_J2505
                    ' Adds the DIV 4 row's J2501 (and J2505 on the next line) to this row's own
                    ' figures, just as J2211 and J2215 do.
                    upSql += ",J2511 =  " & (wJ2321 + wJ2331 + wtemp_J2501 + Refer2("JISY07011", "J2501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "04", ""))
                    upSql += ",J2515 =  " & (wJ2321 + wJ2331 + wtemp_J2505 + Refer2("JISY07011", "J2505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "04", ""))

                    ' The sixth group repeats the pattern with the 26/28 columns.
                    upSql += ",J2621 =  " & wJ2621
                    upSql += ",J2631 =  " & wJ2631
                    upSql += ",J2801 =  " & wtemp_J2801
                    upSql += ",J2805 =  " & wtemp_J2805
                    ' Adds the DIV 4 row's J2801 (and J2805 on the next line) to this group's own
                    ' figures.
                    upSql += ",J2811 =  " & (wJ2621 + wJ2631 + wtemp_J2801 + Refer2("JISY07011", "J2801", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "04", ""))
                    upSql += ",J2815 =  " & (wJ2621 + wJ2631 + wtemp_J2805 + Refer2("JISY07011", "J2805", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "04", ""))

                    ' PKSEQ, read with the row, limits the UPDATE to the row it came from; the
                    ' trailing semicolon ends the statement.
                    upSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One statement is sent per row. If it fails, control jumps to the Catch and
                    ' the remaining rows are not processed.
                    _database.ExecuteSql(upSql)
                End While

            End If
            ' Reached only when the loop ends normally, including when no row matched.
            J060111更51 = True

        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' the inner exception, so the caller can tell where the failure came from.
            Throw New Exception("J060111更51 " + ex.Message, ex)
        Finally
            ' Runs after success or failure. dr is still Nothing if ExecuteSql2 itself threw,
            ' hence the check before Dispose.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
