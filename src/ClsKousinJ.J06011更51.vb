' Recomputes derived total columns on the DIV 00 rows of JISY07011 for the current FiscalYear and
' PrefectureNumber. It selects either one insurer or every insurer flagged in 保険者マスタ, then works
' through the result row by row. For each row it reads two expression totals from JISY081 and two
' from JISY0812 through Refer2, and sums two groups of nine columns for each of the J1 and J2
' sides. It also reads J2201 and J2205 from the matching DIV 02 row and writes all results back
' with one UPDATE keyed on PKSEQ. Each UPDATE runs through _database while the SELECT reader is
' still open, and the Finally block closes that reader.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 selects the scope: 0 means the single InsurerNumber and 1 means every insurer whose
    ''' master SEL is 1. The function returns True once the loop ends, even when no row matched; any
    ''' failure is rethrown with the method name prefixed.
    ''' </summary>
    Public Function J06011更51(gikbn1 As Integer) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim sSQL As String = ""
        ' These four hold the Refer2 totals for the current row and are overwritten on each pass
        ' of the loop.
        Dim wsda As Decimal = Nothing
        Dim wsdc As Decimal = Nothing
        Dim snda As Decimal = Nothing
        Dim sndc As Decimal = Nothing
        ' sJ51–sJ54 are declared outside the loop, while sJ55–sJ59 and sK51–sK59 are declared
        ' inside it. All of them are reused, first for the J104 columns and then for the J204
        ' columns of the same row.
        Dim sJ51 As Decimal
        Dim sJ52 As Decimal
        Dim sJ53 As Decimal
        Dim sJ54 As Decimal
        Dim JISY0701_NENDO As Date     'BSCKAE01
        ' The Try ensures the reader is disposed on every exit path. It also gives each error one
        ' wrapping with the method name.
        Try

            'J061-1
            'J110,J112
            sSQL = "select "
            'J0411
            sSQL = sSQL & " tb1.PKSEQ as tb1_PKSEQ"
            sSQL = sSQL & ",tb1.NENDO as tb1_NENDO"
            sSQL = sSQL & ",tb1.TUKI as tb1_TUKI"
            sSQL = sSQL & ",tb1.TCD as tb1_TCD"
            sSQL = sSQL & ",tb1.HCD as tb1_HCD"
            sSQL = sSQL & ",tb1.DIV as tb1_DIV"
            sSQL = sSQL & ",tb1.CHKKEY as tb1_CHKKEY"
            sSQL = sSQL & ",tb1.J1021 as tb1_J1021"
            sSQL = sSQL & ",tb1.J1031 as tb1_J1031"
            sSQL = sSQL & ",tb1.J100101 as tb1_J100101"
            sSQL = sSQL & ",tb1.J100102 as tb1_J100102"
            sSQL = sSQL & ",tb1.J100103 as tb1_J100103"
            sSQL = sSQL & ",tb1.J100104 as tb1_J100104"
            sSQL = sSQL & ",tb1.J100105 as tb1_J100105"
            sSQL = sSQL & ",tb1.J100106 as tb1_J100106"
            sSQL = sSQL & ",tb1.J100107 as tb1_J100107"
            sSQL = sSQL & ",tb1.J100108 as tb1_J100108"
            sSQL = sSQL & ",tb1.J100109 as tb1_J100109"
            sSQL = sSQL & ",tb1.J100201 as tb1_J100201"
            sSQL = sSQL & ",tb1.J100202 as tb1_J100202"
            sSQL = sSQL & ",tb1.J100203 as tb1_J100203"
            sSQL = sSQL & ",tb1.J100204 as tb1_J100204"
            sSQL = sSQL & ",tb1.J100205 as tb1_J100205"
            sSQL = sSQL & ",tb1.J100206 as tb1_J100206"
            sSQL = sSQL & ",tb1.J100207 as tb1_J100207"
            sSQL = sSQL & ",tb1.J100208 as tb1_J100208"
            sSQL = sSQL & ",tb1.J100209 as tb1_J100209"
            sSQL = sSQL & ",tb1.J100301 as tb1_J100301"
            sSQL = sSQL & ",tb1.J100302 as tb1_J100302"
            sSQL = sSQL & ",tb1.J100303 as tb1_J100303"
            sSQL = sSQL & ",tb1.J100304 as tb1_J100304"
            sSQL = sSQL & ",tb1.J100305 as tb1_J100305"
            sSQL = sSQL & ",tb1.J100306 as tb1_J100306"
            sSQL = sSQL & ",tb1.J100307 as tb1_J100307"
            sSQL = sSQL & ",tb1.J100308 as tb1_J100308"
            sSQL = sSQL & ",tb1.J100309 as tb1_J100309"
            sSQL = sSQL & ",tb1.J100401 as tb1_J100401"
            sSQL = sSQL & ",tb1.J100402 as tb1_J100402"
            sSQL = sSQL & ",tb1.J100403 as tb1_J100403"
            sSQL = sSQL & ",tb1.J100404 as tb1_J100404"
            sSQL = sSQL & ",tb1.J100405 as tb1_J100405"
            sSQL = sSQL & ",tb1.J100406 as tb1_J100406"
            sSQL = sSQL & ",tb1.J100407 as tb1_J100407"
            sSQL = sSQL & ",tb1.J100408 as tb1_J100408"
            sSQL = sSQL & ",tb1.J100409 as tb1_J100409"
            sSQL = sSQL & ",tb1.J104001 as tb1_J104001"
            sSQL = sSQL & ",tb1.J104002 as tb1_J104002"
            sSQL = sSQL & ",tb1.J104003 as tb1_J104003"
            sSQL = sSQL & ",tb1.J104004 as tb1_J104004"
            sSQL = sSQL & ",tb1.J104005 as tb1_J104005"
            sSQL = sSQL & ",tb1.J104006 as tb1_J104006"
            sSQL = sSQL & ",tb1.J104007 as tb1_J104007"
            sSQL = sSQL & ",tb1.J104008 as tb1_J104008"
            sSQL = sSQL & ",tb1.J104009 as tb1_J104009"
            ' J104101–J104109 here and J104501–J104509 below are summed into wJ111 and wJ115. The
            ' matching J204 groups feed wJ211 and wJ215 in the same way.
            sSQL = sSQL & ",tb1.J104101 as tb1_J104101"
            sSQL = sSQL & ",tb1.J104102 as tb1_J104102"
            sSQL = sSQL & ",tb1.J104103 as tb1_J104103"
            sSQL = sSQL & ",tb1.J104104 as tb1_J104104"
            sSQL = sSQL & ",tb1.J104105 as tb1_J104105"
            sSQL = sSQL & ",tb1.J104106 as tb1_J104106"
            sSQL = sSQL & ",tb1.J104107 as tb1_J104107"
            sSQL = sSQL & ",tb1.J104108 as tb1_J104108"
            sSQL = sSQL & ",tb1.J104109 as tb1_J104109"
            sSQL = sSQL & ",tb1.J104401 as tb1_J104401"
            sSQL = sSQL & ",tb1.J104402 as tb1_J104402"
            sSQL = sSQL & ",tb1.J104403 as tb1_J104403"
            sSQL = sSQL & ",tb1.J104404 as tb1_J104404"
            sSQL = sSQL & ",tb1.J104405 as tb1_J104405"
            sSQL = sSQL & ",tb1.J104406 as tb1_J104406"
            sSQL = sSQL & ",tb1.J104407 as tb1_J104407"
            sSQL = sSQL & ",tb1.J104408 as tb1_J104408"
            sSQL = sSQL & ",tb1.J104409 as tb1_J104409"
            sSQL = sSQL & ",tb1.J104501 as tb1_J104501"
            sSQL = sSQL & ",tb1.J104502 as tb1_J104502"
            sSQL = sSQL & ",tb1.J104503 as tb1_J104503"
            sSQL = sSQL & ",tb1.J104504 as tb1_J104504"
            sSQL = sSQL & ",tb1.J104505 as tb1_J104505"
            sSQL = sSQL & ",tb1.J104506 as tb1_J104506"
            sSQL = sSQL & ",tb1.J104507 as tb1_J104507"
            sSQL = sSQL & ",tb1.J104508 as tb1_J104508"
            sSQL = sSQL & ",tb1.J104509 as tb1_J104509"
            sSQL = sSQL & ",tb1.J1201 as tb1_J1201"
            sSQL = sSQL & ",tb1.J1205 as tb1_J1205"
            sSQL = sSQL & ",tb1.J1211 as tb1_J1211"
            sSQL = sSQL & ",tb1.J1215 as tb1_J1215"
            sSQL = sSQL & ",tb1.J2021 as tb1_J2021"
            sSQL = sSQL & ",tb1.J2031 as tb1_J2031"
            sSQL = sSQL & ",tb1.J200101 as tb1_J200101"
            sSQL = sSQL & ",tb1.J200102 as tb1_J200102"
            sSQL = sSQL & ",tb1.J200103 as tb1_J200103"
            sSQL = sSQL & ",tb1.J200104 as tb1_J200104"
            sSQL = sSQL & ",tb1.J200105 as tb1_J200105"
            sSQL = sSQL & ",tb1.J200106 as tb1_J200106"
            sSQL = sSQL & ",tb1.J200107 as tb1_J200107"
            sSQL = sSQL & ",tb1.J200108 as tb1_J200108"
            sSQL = sSQL & ",tb1.J200109 as tb1_J200109"
            sSQL = sSQL & ",tb1.J200201 as tb1_J200201"
            sSQL = sSQL & ",tb1.J200202 as tb1_J200202"
            sSQL = sSQL & ",tb1.J200203 as tb1_J200203"
            sSQL = sSQL & ",tb1.J200204 as tb1_J200204"
            sSQL = sSQL & ",tb1.J200205 as tb1_J200205"
            sSQL = sSQL & ",tb1.J200206 as tb1_J200206"
            sSQL = sSQL & ",tb1.J200207 as tb1_J200207"
            sSQL = sSQL & ",tb1.J200208 as tb1_J200208"
            sSQL = sSQL & ",tb1.J200209 as tb1_J200209"
            sSQL = sSQL & ",tb1.J200301 as tb1_J200301"
            sSQL = sSQL & ",tb1.J200302 as tb1_J200302"
            sSQL = sSQL & ",tb1.J200303 as tb1_J200303"
            sSQL = sSQL & ",tb1.J200304 as tb1_J200304"
            sSQL = sSQL & ",tb1.J200305 as tb1_J200305"
            sSQL = sSQL & ",tb1.J200306 as tb1_J200306"
            sSQL = sSQL & ",tb1.J200307 as tb1_J200307"
            sSQL = sSQL & ",tb1.J200308 as tb1_J200308"
            sSQL = sSQL & ",tb1.J200309 as tb1_J200309"
            sSQL = sSQL & ",tb1.J200401 as tb1_J200401"
            sSQL = sSQL & ",tb1.J200402 as tb1_J200402"
            sSQL = sSQL & ",tb1.J200403 as tb1_J200403"
            sSQL = sSQL & ",tb1.J200404 as tb1_J200404"
            sSQL = sSQL & ",tb1.J200405 as tb1_J200405"
            sSQL = sSQL & ",tb1.J200406 as tb1_J200406"
            sSQL = sSQL & ",tb1.J200407 as tb1_J200407"
            sSQL = sSQL & ",tb1.J200408 as tb1_J200408"
            sSQL = sSQL & ",tb1.J200409 as tb1_J200409"
            sSQL = sSQL & ",tb1.J204001 as tb1_J204001"
            sSQL = sSQL & ",tb1.J204002 as tb1_J204002"
            sSQL = sSQL & ",tb1.J204003 as tb1_J204003"
            sSQL = sSQL & ",tb1.J204004 as tb1_J204004"
            sSQL = sSQL & ",tb1.J204005 as tb1_J204005"
            sSQL = sSQL & ",tb1.J204006 as tb1_J204006"
            sSQL = sSQL & ",tb1.J204007 as tb1_J204007"
            sSQL = sSQL & ",tb1.J204008 as tb1_J204008"
            sSQL = sSQL & ",tb1.J204009 as tb1_J204009"
            sSQL = sSQL & ",tb1.J204101 as tb1_J204101"
            sSQL = sSQL & ",tb1.J204102 as tb1_J204102"
            sSQL = sSQL & ",tb1.J204103 as tb1_J204103"
            sSQL = sSQL & ",tb1.J204104 as tb1_J204104"
            sSQL = sSQL & ",tb1.J204105 as tb1_J204105"
            sSQL = sSQL & ",tb1.J204106 as tb1_J204106"
            sSQL = sSQL & ",tb1.J204107 as tb1_J204107"
            sSQL = sSQL & ",tb1.J204108 as tb1_J204108"
            sSQL = sSQL & ",tb1.J204109 as tb1_J204109"
            sSQL = sSQL & ",tb1.J204401 as tb1_J204401"
            sSQL = sSQL & ",tb1.J204402 as tb1_J204402"
            sSQL = sSQL & ",tb1.J204403 as tb1_J204403"
            sSQL = sSQL & ",tb1.J204404 as tb1_J204404"
            sSQL = sSQL & ",tb1.J204405 as tb1_J204405"
            sSQL = sSQL & ",tb1.J204406 as tb1_J204406"
            sSQL = sSQL & ",tb1.J204407 as tb1_J204407"
            sSQL = sSQL & ",tb1.J204408 as tb1_J204408"
            sSQL = sSQL & ",tb1.J204409 as tb1_J204409"
            sSQL = sSQL & ",tb1.J204501 as tb1_J204501"
            sSQL = sSQL & ",tb1.J204502 as tb1_J204502"
            sSQL = sSQL & ",tb1.J204503 as tb1_J204503"
            sSQL = sSQL & ",tb1.J204504 as tb1_J204504"
            sSQL = sSQL & ",tb1.J204505 as tb1_J204505"
            sSQL = sSQL & ",tb1.J204506 as tb1_J204506"
            sSQL = sSQL & ",tb1.J204507 as tb1_J204507"
            sSQL = sSQL & ",tb1.J204508 as tb1_J204508"
            sSQL = sSQL & ",tb1.J204509 as tb1_J204509"
            sSQL = sSQL & ",tb1.J2201 as tb1_J2201"
            sSQL = sSQL & ",tb1.J2205 as tb1_J2205"
            sSQL = sSQL & ",tb1.J2211 as tb1_J2211"
            sSQL = sSQL & ",tb1.J2215 as tb1_J2215"
            ' The same table is both read here and updated in the loop. Only rows that pass this
            ' filter are written.
            sSQL = sSQL & " from JISY07011 as tb1"
            ' FiscalYear is compared as a quoted string, while the prefecture and insurer numbers
            ' go in as bare numbers.
            sSQL = sSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
            sSQL = sSQL & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
            ' gikbn1 is inlined as a literal, so exactly one branch can be true: "0 = 0" enables
            ' the InsurerNumber match and "1 = 1" enables the master-flag match. Any other value
            ' makes both branches false, so nothing is selected and the function still returns
            ' True.
            sSQL = sSQL & " and " & " ("
            sSQL = sSQL & "("
            sSQL = sSQL & "tb1.HCD =  " & InsurerNumber.ToString & " "
            sSQL = sSQL & " and   " & gikbn1.ToString & " = 0"
            sSQL = sSQL & ")"
            sSQL = sSQL & " or "
            sSQL = sSQL & "("
            ' This is a scalar subquery on the row's own TCD and HCD. If no master row exists it
            ' yields NULL, the "= 1" test is not true, and the row is skipped.
            sSQL = sSQL & " (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and  HCD = tb1.HCD)  = 1"
            sSQL = sSQL & "  and   " & gikbn1.ToString & "= 1"
            sSQL = sSQL & ")"
            sSQL = sSQL & ")"
            ' The HCD range is inclusive at both ends. Restricting to DIV 00 matters because the
            ' DIV 02 rows read later by Refer2 are never the target of the UPDATE.
            sSQL = sSQL & "  and " & " tb1.HCD between 300 and 887"
            sSQL = sSQL & "  and " & " tb1.DIV = 00 "

            ' ExecuteSql2 returns the open data reader that drives the loop.
            reader = _database.ExecuteSql2(sSQL)

            ' With no rows the loop is skipped and the method goes straight to returning True.
            If reader.HasRows = True Then
                ' Read() advances one row and returns False after the last one, which ends the
                ' loop.
                Do Until reader.Read() <> True
                    ' The two Refer2 calls that follow query JISY081 with the current row's NENDO,
                    ' TCD and HCD. Each passes an add-and-subtract column expression: the first
                    ' uses three column pairs and the second uses five. Their results become J1021
                    ' and J1031 and also feed J1211 and J1215.
                    JISY0701_NENDO = reader("tb1_NENDO")

                    'J0611   ＊
                    '請求年月１ＸＸＸＸ
                    wsda = Refer2("JISY081",     'BSCKAE01
                                  "J0011-J0015+J0071-J0075+J0171-J0175",
                                  "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"),
                                  "")
                    '審査支払年月
                    wsdc = Refer2("JISY081",     'BSCKAE01
                                  "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                                  "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"),
                                  "")

                    ' Each field is converted implicitly to Decimal. A NULL in any of these
                    ' columns raises a conversion error, which the Catch wraps, and that stops the
                    ' whole run.
                    sJ51 = reader("tb1_J104101")
                    sJ52 = reader("tb1_J104102")
                    sJ53 = reader("tb1_J104103")
                    sJ54 = reader("tb1_J104104")
                    Dim sJ55 As Decimal = reader("tb1_J104105")
                    Dim sJ56 As Decimal = reader("tb1_J104106")
                    Dim sJ57 As Decimal = reader("tb1_J104107")
                    Dim sJ58 As Decimal = reader("tb1_J104108")
                    Dim sJ59 As Decimal = reader("tb1_J104109")

                    Dim sK51 As Decimal = reader("tb1_J104501")
                    Dim sK52 As Decimal = reader("tb1_J104502")
                    Dim sK53 As Decimal = reader("tb1_J104503")
                    Dim sK54 As Decimal = reader("tb1_J104504")
                    Dim sK55 As Decimal = reader("tb1_J104505")
                    Dim sK56 As Decimal = reader("tb1_J104506")
                    Dim sK57 As Decimal = reader("tb1_J104507")
                    Dim sK58 As Decimal = reader("tb1_J104508")
                    Dim sK59 As Decimal = reader("tb1_J104509")

                    ' Both sums are plain nine-term totals. For example, J104101 = 100, J104109 =
                    ' 50 and the rest 0 give wJ111 = 150.
                    Dim wJ111 As Decimal = sJ51 + sJ52 + sJ53 + sJ54 + sJ55 + sJ56 + sJ57 + sJ58 + sJ59
                    Dim wJ115 As Decimal = sK51 + sK52 + sK53 + sK54 + sK55 + sK56 + sK57 + sK58 + sK59

                    '当該年度前年度分看護職員処遇改善（介護報酬）等７７／１００サービス費総額
                    snda = Refer2("JISY0812",    'BSCKAE01
                                  "J0011-J0015+J0071-J0075+J0171-J0175",
                                  "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"),
                                  "")
                    'うち１円未満処理額
                    sndc = Refer2("JISY0812",    'BSCKAE01
                                  "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                                  "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"),
                                  "")

                    ' snda and sndc were just fetched with the same two expressions as wsda and
                    ' wsdc, but against JISY0812. The variables are now reloaded from the J204
                    ' groups of the same row.
                    sJ51 = reader("tb1_J204101")
                    sJ52 = reader("tb1_J204102")
                    sJ53 = reader("tb1_J204103")
                    sJ54 = reader("tb1_J204104")
                    sJ55 = reader("tb1_J204105")
                    sJ56 = reader("tb1_J204106")
                    sJ57 = reader("tb1_J204107")
                    sJ58 = reader("tb1_J204108")
                    sJ59 = reader("tb1_J204109")

                    sK51 = reader("tb1_J204501")
                    sK52 = reader("tb1_J204502")
                    sK53 = reader("tb1_J204503")
                    sK54 = reader("tb1_J204504")
                    sK55 = reader("tb1_J204505")
                    sK56 = reader("tb1_J204506")
                    sK57 = reader("tb1_J204507")
                    sK58 = reader("tb1_J204508")
                    sK59 = reader("tb1_J204509")

                    ' These mirror wJ111 and wJ115 for the J2 side and are written to J2201 and
                    ' J2205. They are also added into J2211 and J2215.
                    Dim wJ211 As Decimal = sJ51 + sJ52 + sJ53 + sJ54 + sJ55 + sJ56 + sJ57 + sJ58 + sJ59
                    Dim wJ215 As Decimal = sK51 + sK52 + sK53 + sK54 + sK55 + sK56 + sK57 + sK58 + sK59


                    '更新
                    sSQL = "UPDATE JISY07011 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are set back to the values just read, so the
                    ' key columns keep their values. CHKKEY is the only text value here, and its
                    ' single quotes are doubled so it stays one SQL literal.
                    sSQL = sSQL & " NENDO =  '" & reader("tb1_NENDO") & "'"
                    sSQL = sSQL & ",TCD =  " & reader("tb1_TCD")
                    sSQL = sSQL & ",HCD =  " & reader("tb1_HCD")
                    sSQL = sSQL & ",DIV =  " & reader("tb1_DIV")
                    sSQL = sSQL & ",CHKKEY =  " & "'" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' J1021 and J1031 store wsda and wsdc, and the following lines add both into
                    ' J1211 and J1215. For example, wsda 1000, wsdc 20 and wJ111 150 give J1211 =
                    ' 1170.
                    sSQL = sSQL & ",J1021 =  " & wsda
                    sSQL = sSQL & ",J1031 =  " & wsdc
                    'サービス費計（８）＋（９）(24～26)自己ロジ作成データ.ｼｽﾃﾑ提供ﾃﾞｰﾀ（知事済）．J0811～J0815 ,自己ロジ作成データ.J0821～J0825
                    sSQL = sSQL & ",J1201 =  " & wJ111
                    'うち１円未満繰入額
                    sSQL = sSQL & ",J1205 =  " & wJ115
                    'Ｂ合計サービス費＝様式第１２号（１－１）事業所（６）さくいんに掲げる事業所の(Ｂ)の額 +（２３）＋（３６）全サービス共通( ㉑ +㉔)
                    sSQL = sSQL & ",J1211 =  " & wsda + wsdc + wJ111
                    'Ｂうち１円未満繰入額
                    sSQL = sSQL & ",J1215 =  " & wsda + wsdc + wJ115
                    'サービス費計（８）＋（９）
                    sSQL = sSQL & ",J2021 =  " & snda
                    ' J2031 takes sndc, and J2201 and J2205 take the nine-column sums computed
                    ' from this row's own J204 groups.
                    sSQL = sSQL & ",J2031 =  " & sndc
                    sSQL = sSQL & ",J2201 =  " & wJ211
                    sSQL = sSQL & ",J2205 =  " & wJ215
                    ' wJ is J2201 of the DIV 02 row with the same NENDO, TCD and HCD. Because only
                    ' DIV 00 rows are updated, this value does not change while the loop runs.
                    Dim wJ = Refer2("JISY07011",    'BSCKAE01
                                  "J2201",
                                  "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "02",
                                  "")
                    ' Unlike J1211, the J2 total also adds the DIV 02 row's J2201. For example,
                    ' snda 500, sndc 10, wJ211 80 and wJ 40 give J2211 = 630.
                    sSQL = sSQL & ",J2211 =  " & snda + sndc + wJ211 + wJ
                    ' wDA0 is the same DIV 02 row's J2205. It plays the role in J2215 that wJ
                    ' plays in J2211.
                    Dim wDA0 = Refer2("JISY07011",       'BSCKAE01
                                      "J2205",
                                      "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "02",
                                      "")
                    ' J2215 = snda + sndc + wJ215 + wDA0, the same pattern as J2211 but built on
                    ' the J2045 group.
                    sSQL = sSQL & ",J2215 =  " & snda + sndc + wJ215 + wDA0
                    ' PKSEQ of the current row identifies the single record to update.
                    sSQL = sSQL & " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' Each row is written by its own ExecuteSql call as soon as it is computed. If
                    ' an exception occurs part-way through, the rows before it have already been
                    ' sent.
                    Call _database.ExecuteSql(sSQL)

                Loop
            End If

            ' This result is reached after the loop finishes, whether any rows matched or not.
            J06011更51 = True

            ' Leaving here still runs the Finally block, so the reader is disposed.
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed with
            ' the method name.
            Throw New Exception("J06011更51 " & ex.Message, ex)
        Finally
            ' The reader is still Nothing if the failure happened before ExecuteSql2 returned, so
            ' this check guards the Dispose call.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function

End Class
