' Recalculates stored total columns in JISY07001A for one fiscal year and prefecture, either for
' the single insurer in InsurerNumber (gikbn1 = 0) or for every insurer whose 保険者マスタ SEL flag is 1
' (gikbn1 = 1). One SELECT picks the matching rows. For each row, Refer2 fetches two 国保 values
' from JISY082 and two 後期 values from JISY0822, using that row's NENDO, TCD and HCD. These are
' combined with row-level sums of the J1041xx, J1045xx, J2041xx and J2045xx amount columns. Each
' row is then rewritten with its own UPDATE keyed by PKSEQ while the reader is still being walked.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '---------------------------------------------------------------------
    ' 機能      : J06005更51
    '
    ' 返り値    : True  = 正常
    '             False = 異常
    '
    ' 機能説明  : 手書き項目
    '
    ' 備考      :
    '---------------------------------------------------------------------
    Public Function J06005更51(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever handed back a
        ' reader; if the query throws, dr stays Nothing and nothing is disposed.
        Dim dr As OdbcDataReader = Nothing
        ' Default result is False, but every path below either sets True before leaving or throws,
        ' so callers see failures as exceptions rather than a False return.
        J06005更51 = False

        ''手書き項目
        Dim wkSQL As String = "select "
        ' Every column gets a tb1_ alias, and the loop reads values back by those alias names, so
        ' renaming an alias here means changing the matching dr("tb1_...") lookup too. PKSEQ is
        ' the key for the per-row UPDATE, and NENDO, TCD and HCD build the Refer2 filter.
        wkSQL = wkSQL & " tb1.PKSEQ as tb1_PKSEQ"
        wkSQL = wkSQL & ",tb1.NENDO as tb1_NENDO"
        wkSQL = wkSQL & ",tb1.TUKI as tb1_TUKI"
        wkSQL = wkSQL & ",tb1.TCD as tb1_TCD"
        wkSQL = wkSQL & ",tb1.HCD as tb1_HCD"
        wkSQL = wkSQL & ",tb1.DIV as tb1_DIV"
        wkSQL = wkSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' J1021 and J1031 are the same columns the UPDATE below overwrites with w11 and w31; their
        ' selected values are not used in the calculation.
        wkSQL = wkSQL & ",tb1.J1021 as tb1_J1021"
        wkSQL = wkSQL & ",tb1.J1031 as tb1_J1031"
        wkSQL = wkSQL & ",tb1.J100101 as tb1_J100101"
        wkSQL = wkSQL & ",tb1.J100102 as tb1_J100102"
        wkSQL = wkSQL & ",tb1.J100103 as tb1_J100103"
        wkSQL = wkSQL & ",tb1.J100104 as tb1_J100104"
        wkSQL = wkSQL & ",tb1.J100105 as tb1_J100105"
        wkSQL = wkSQL & ",tb1.J100106 as tb1_J100106"
        wkSQL = wkSQL & ",tb1.J100107 as tb1_J100107"
        wkSQL = wkSQL & ",tb1.J100108 as tb1_J100108"
        wkSQL = wkSQL & ",tb1.J100109 as tb1_J100109"
        wkSQL = wkSQL & ",tb1.J100110 as tb1_J100110"
        wkSQL = wkSQL & ",tb1.J100111 as tb1_J100111"
        wkSQL = wkSQL & ",tb1.J100112 as tb1_J100112"
        wkSQL = wkSQL & ",tb1.J100113 as tb1_J100113"
        wkSQL = wkSQL & ",tb1.J100114 as tb1_J100114"
        wkSQL = wkSQL & ",tb1.J100115 as tb1_J100115"
        wkSQL = wkSQL & ",tb1.J100201 as tb1_J100201"
        wkSQL = wkSQL & ",tb1.J100202 as tb1_J100202"
        wkSQL = wkSQL & ",tb1.J100203 as tb1_J100203"
        wkSQL = wkSQL & ",tb1.J100204 as tb1_J100204"
        wkSQL = wkSQL & ",tb1.J100205 as tb1_J100205"
        wkSQL = wkSQL & ",tb1.J100206 as tb1_J100206"
        wkSQL = wkSQL & ",tb1.J100207 as tb1_J100207"
        wkSQL = wkSQL & ",tb1.J100208 as tb1_J100208"
        wkSQL = wkSQL & ",tb1.J100209 as tb1_J100209"
        wkSQL = wkSQL & ",tb1.J100210 as tb1_J100210"
        wkSQL = wkSQL & ",tb1.J100211 as tb1_J100211"
        wkSQL = wkSQL & ",tb1.J100212 as tb1_J100212"
        wkSQL = wkSQL & ",tb1.J100213 as tb1_J100213"
        wkSQL = wkSQL & ",tb1.J100214 as tb1_J100214"
        wkSQL = wkSQL & ",tb1.J100215 as tb1_J100215"
        wkSQL = wkSQL & ",tb1.J100301 as tb1_J100301"
        wkSQL = wkSQL & ",tb1.J100302 as tb1_J100302"
        wkSQL = wkSQL & ",tb1.J100303 as tb1_J100303"
        wkSQL = wkSQL & ",tb1.J100304 as tb1_J100304"
        wkSQL = wkSQL & ",tb1.J100305 as tb1_J100305"
        wkSQL = wkSQL & ",tb1.J100306 as tb1_J100306"
        wkSQL = wkSQL & ",tb1.J100307 as tb1_J100307"
        wkSQL = wkSQL & ",tb1.J100308 as tb1_J100308"
        wkSQL = wkSQL & ",tb1.J100309 as tb1_J100309"
        wkSQL = wkSQL & ",tb1.J100310 as tb1_J100310"
        wkSQL = wkSQL & ",tb1.J100311 as tb1_J100311"
        wkSQL = wkSQL & ",tb1.J100312 as tb1_J100312"
        wkSQL = wkSQL & ",tb1.J100313 as tb1_J100313"
        wkSQL = wkSQL & ",tb1.J100314 as tb1_J100314"
        wkSQL = wkSQL & ",tb1.J100315 as tb1_J100315"
        wkSQL = wkSQL & ",tb1.J100401 as tb1_J100401"
        wkSQL = wkSQL & ",tb1.J100402 as tb1_J100402"
        wkSQL = wkSQL & ",tb1.J100403 as tb1_J100403"
        wkSQL = wkSQL & ",tb1.J100404 as tb1_J100404"
        wkSQL = wkSQL & ",tb1.J100405 as tb1_J100405"
        wkSQL = wkSQL & ",tb1.J100406 as tb1_J100406"
        wkSQL = wkSQL & ",tb1.J100407 as tb1_J100407"
        wkSQL = wkSQL & ",tb1.J100408 as tb1_J100408"
        wkSQL = wkSQL & ",tb1.J100409 as tb1_J100409"
        wkSQL = wkSQL & ",tb1.J100410 as tb1_J100410"
        wkSQL = wkSQL & ",tb1.J100411 as tb1_J100411"
        wkSQL = wkSQL & ",tb1.J100412 as tb1_J100412"
        wkSQL = wkSQL & ",tb1.J100413 as tb1_J100413"
        wkSQL = wkSQL & ",tb1.J100414 as tb1_J100414"
        wkSQL = wkSQL & ",tb1.J100415 as tb1_J100415"
        wkSQL = wkSQL & ",tb1.J104001 as tb1_J104001"
        wkSQL = wkSQL & ",tb1.J104002 as tb1_J104002"
        wkSQL = wkSQL & ",tb1.J104003 as tb1_J104003"
        wkSQL = wkSQL & ",tb1.J104004 as tb1_J104004"
        wkSQL = wkSQL & ",tb1.J104005 as tb1_J104005"
        wkSQL = wkSQL & ",tb1.J104006 as tb1_J104006"
        wkSQL = wkSQL & ",tb1.J104007 as tb1_J104007"
        wkSQL = wkSQL & ",tb1.J104008 as tb1_J104008"
        wkSQL = wkSQL & ",tb1.J104009 as tb1_J104009"
        wkSQL = wkSQL & ",tb1.J104010 as tb1_J104010"
        wkSQL = wkSQL & ",tb1.J104011 as tb1_J104011"
        wkSQL = wkSQL & ",tb1.J104012 as tb1_J104012"
        wkSQL = wkSQL & ",tb1.J104013 as tb1_J104013"
        wkSQL = wkSQL & ",tb1.J104014 as tb1_J104014"
        wkSQL = wkSQL & ",tb1.J104015 as tb1_J104015"
        ' J104101 to J104115 are the fifteen amounts whose sum becomes both w23 and the new J1201.
        wkSQL = wkSQL & ",tb1.J104101 as tb1_J104101"
        wkSQL = wkSQL & ",tb1.J104102 as tb1_J104102"
        wkSQL = wkSQL & ",tb1.J104103 as tb1_J104103"
        wkSQL = wkSQL & ",tb1.J104104 as tb1_J104104"
        wkSQL = wkSQL & ",tb1.J104105 as tb1_J104105"
        wkSQL = wkSQL & ",tb1.J104106 as tb1_J104106"
        wkSQL = wkSQL & ",tb1.J104107 as tb1_J104107"
        wkSQL = wkSQL & ",tb1.J104108 as tb1_J104108"
        wkSQL = wkSQL & ",tb1.J104109 as tb1_J104109"
        wkSQL = wkSQL & ",tb1.J104110 as tb1_J104110"
        wkSQL = wkSQL & ",tb1.J104111 as tb1_J104111"
        wkSQL = wkSQL & ",tb1.J104112 as tb1_J104112"
        wkSQL = wkSQL & ",tb1.J104113 as tb1_J104113"
        wkSQL = wkSQL & ",tb1.J104114 as tb1_J104114"
        wkSQL = wkSQL & ",tb1.J104115 as tb1_J104115"
        ' J104401 to J104415 are read into locals in the loop but take no part in any total
        ' written by the UPDATE.
        wkSQL = wkSQL & ",tb1.J104401 as tb1_J104401"
        wkSQL = wkSQL & ",tb1.J104402 as tb1_J104402"
        wkSQL = wkSQL & ",tb1.J104403 as tb1_J104403"
        wkSQL = wkSQL & ",tb1.J104404 as tb1_J104404"
        wkSQL = wkSQL & ",tb1.J104405 as tb1_J104405"
        wkSQL = wkSQL & ",tb1.J104406 as tb1_J104406"
        wkSQL = wkSQL & ",tb1.J104407 as tb1_J104407"
        wkSQL = wkSQL & ",tb1.J104408 as tb1_J104408"
        wkSQL = wkSQL & ",tb1.J104409 as tb1_J104409"
        wkSQL = wkSQL & ",tb1.J104410 as tb1_J104410"
        wkSQL = wkSQL & ",tb1.J104411 as tb1_J104411"
        wkSQL = wkSQL & ",tb1.J104412 as tb1_J104412"
        wkSQL = wkSQL & ",tb1.J104413 as tb1_J104413"
        wkSQL = wkSQL & ",tb1.J104414 as tb1_J104414"
        wkSQL = wkSQL & ",tb1.J104415 as tb1_J104415"
        ' J104501 to J104515 are the fifteen amounts whose sum becomes both w27 and the new J1205.
        wkSQL = wkSQL & ",tb1.J104501 as tb1_J104501"
        wkSQL = wkSQL & ",tb1.J104502 as tb1_J104502"
        wkSQL = wkSQL & ",tb1.J104503 as tb1_J104503"
        wkSQL = wkSQL & ",tb1.J104504 as tb1_J104504"
        wkSQL = wkSQL & ",tb1.J104505 as tb1_J104505"
        wkSQL = wkSQL & ",tb1.J104506 as tb1_J104506"
        wkSQL = wkSQL & ",tb1.J104507 as tb1_J104507"
        wkSQL = wkSQL & ",tb1.J104508 as tb1_J104508"
        wkSQL = wkSQL & ",tb1.J104509 as tb1_J104509"
        wkSQL = wkSQL & ",tb1.J104510 as tb1_J104510"
        wkSQL = wkSQL & ",tb1.J104511 as tb1_J104511"
        wkSQL = wkSQL & ",tb1.J104512 as tb1_J104512"
        wkSQL = wkSQL & ",tb1.J104513 as tb1_J104513"
        wkSQL = wkSQL & ",tb1.J104514 as tb1_J104514"
        wkSQL = wkSQL & ",tb1.J104515 as tb1_J104515"
        ' J1201, J1205, J1211 and J1215 are the 国保 totals that the UPDATE recomputes for each row.
        wkSQL = wkSQL & ",tb1.J1201 as tb1_J1201"
        wkSQL = wkSQL & ",tb1.J1205 as tb1_J1205"
        wkSQL = wkSQL & ",tb1.J1211 as tb1_J1211"
        wkSQL = wkSQL & ",tb1.J1215 as tb1_J1215"
        wkSQL = wkSQL & ",tb1.J2021 as tb1_J2021"
        wkSQL = wkSQL & ",tb1.J2031 as tb1_J2031"
        ' The J2001xx group has nine entries, not fifteen, so the 後期 side below sums nine columns
        ' per group where the 国保 side sums fifteen.
        wkSQL = wkSQL & ",tb1.J200101 as tb1_J200101"
        wkSQL = wkSQL & ",tb1.J200102 as tb1_J200102"
        wkSQL = wkSQL & ",tb1.J200103 as tb1_J200103"
        wkSQL = wkSQL & ",tb1.J200104 as tb1_J200104"
        wkSQL = wkSQL & ",tb1.J200105 as tb1_J200105"
        wkSQL = wkSQL & ",tb1.J200106 as tb1_J200106"
        wkSQL = wkSQL & ",tb1.J200107 as tb1_J200107"
        wkSQL = wkSQL & ",tb1.J200108 as tb1_J200108"
        wkSQL = wkSQL & ",tb1.J200109 as tb1_J200109"
        wkSQL = wkSQL & ",tb1.J200201 as tb1_J200201"
        wkSQL = wkSQL & ",tb1.J200202 as tb1_J200202"
        wkSQL = wkSQL & ",tb1.J200203 as tb1_J200203"
        wkSQL = wkSQL & ",tb1.J200204 as tb1_J200204"
        wkSQL = wkSQL & ",tb1.J200205 as tb1_J200205"
        wkSQL = wkSQL & ",tb1.J200206 as tb1_J200206"
        wkSQL = wkSQL & ",tb1.J200207 as tb1_J200207"
        wkSQL = wkSQL & ",tb1.J200208 as tb1_J200208"
        wkSQL = wkSQL & ",tb1.J200209 as tb1_J200209"
        wkSQL = wkSQL & ",tb1.J200301 as tb1_J200301"
        wkSQL = wkSQL & ",tb1.J200302 as tb1_J200302"
        wkSQL = wkSQL & ",tb1.J200303 as tb1_J200303"
        wkSQL = wkSQL & ",tb1.J200304 as tb1_J200304"
        wkSQL = wkSQL & ",tb1.J200305 as tb1_J200305"
        wkSQL = wkSQL & ",tb1.J200306 as tb1_J200306"
        wkSQL = wkSQL & ",tb1.J200307 as tb1_J200307"
        wkSQL = wkSQL & ",tb1.J200308 as tb1_J200308"
        wkSQL = wkSQL & ",tb1.J200309 as tb1_J200309"
        wkSQL = wkSQL & ",tb1.J200401 as tb1_J200401"
        wkSQL = wkSQL & ",tb1.J200402 as tb1_J200402"
        wkSQL = wkSQL & ",tb1.J200403 as tb1_J200403"
        wkSQL = wkSQL & ",tb1.J200404 as tb1_J200404"
        wkSQL = wkSQL & ",tb1.J200405 as tb1_J200405"
        wkSQL = wkSQL & ",tb1.J200406 as tb1_J200406"
        wkSQL = wkSQL & ",tb1.J200407 as tb1_J200407"
        wkSQL = wkSQL & ",tb1.J200408 as tb1_J200408"
        wkSQL = wkSQL & ",tb1.J200409 as tb1_J200409"
        wkSQL = wkSQL & ",tb1.J204001 as tb1_J204001"
        wkSQL = wkSQL & ",tb1.J204002 as tb1_J204002"
        wkSQL = wkSQL & ",tb1.J204003 as tb1_J204003"
        wkSQL = wkSQL & ",tb1.J204004 as tb1_J204004"
        wkSQL = wkSQL & ",tb1.J204005 as tb1_J204005"
        wkSQL = wkSQL & ",tb1.J204006 as tb1_J204006"
        wkSQL = wkSQL & ",tb1.J204007 as tb1_J204007"
        wkSQL = wkSQL & ",tb1.J204008 as tb1_J204008"
        wkSQL = wkSQL & ",tb1.J204009 as tb1_J204009"
        ' J204101 to J204109 are summed into w57 and the new J2201.
        wkSQL = wkSQL & ",tb1.J204101 as tb1_J204101"
        wkSQL = wkSQL & ",tb1.J204102 as tb1_J204102"
        wkSQL = wkSQL & ",tb1.J204103 as tb1_J204103"
        wkSQL = wkSQL & ",tb1.J204104 as tb1_J204104"
        wkSQL = wkSQL & ",tb1.J204105 as tb1_J204105"
        wkSQL = wkSQL & ",tb1.J204106 as tb1_J204106"
        wkSQL = wkSQL & ",tb1.J204107 as tb1_J204107"
        wkSQL = wkSQL & ",tb1.J204108 as tb1_J204108"
        wkSQL = wkSQL & ",tb1.J204109 as tb1_J204109"
        wkSQL = wkSQL & ",tb1.J204401 as tb1_J204401"
        wkSQL = wkSQL & ",tb1.J204402 as tb1_J204402"
        wkSQL = wkSQL & ",tb1.J204403 as tb1_J204403"
        wkSQL = wkSQL & ",tb1.J204404 as tb1_J204404"
        wkSQL = wkSQL & ",tb1.J204405 as tb1_J204405"
        wkSQL = wkSQL & ",tb1.J204406 as tb1_J204406"
        wkSQL = wkSQL & ",tb1.J204407 as tb1_J204407"
        wkSQL = wkSQL & ",tb1.J204408 as tb1_J204408"
        wkSQL = wkSQL & ",tb1.J204409 as tb1_J204409"
        ' J204501 to J204509 are summed into w61 and the new J2205.
        wkSQL = wkSQL & ",tb1.J204501 as tb1_J204501"
        wkSQL = wkSQL & ",tb1.J204502 as tb1_J204502"
        wkSQL = wkSQL & ",tb1.J204503 as tb1_J204503"
        wkSQL = wkSQL & ",tb1.J204504 as tb1_J204504"
        wkSQL = wkSQL & ",tb1.J204505 as tb1_J204505"
        wkSQL = wkSQL & ",tb1.J204506 as tb1_J204506"
        wkSQL = wkSQL & ",tb1.J204507 as tb1_J204507"
        wkSQL = wkSQL & ",tb1.J204508 as tb1_J204508"
        wkSQL = wkSQL & ",tb1.J204509 as tb1_J204509"
        ' J2201, J2205, J2211 and J2215 are the 後期 totals recomputed per row, mirroring J1201 to
        ' J1215.
        wkSQL = wkSQL & ",tb1.J2201 as tb1_J2201"
        wkSQL = wkSQL & ",tb1.J2205 as tb1_J2205"
        wkSQL = wkSQL & ",tb1.J2211 as tb1_J2211"
        wkSQL = wkSQL & ",tb1.J2215 as tb1_J2215"
        ' The tb1 alias matters because the correlated subquery in the WHERE clause refers to
        ' tb1.TCD and tb1.HCD.
        wkSQL = wkSQL & " from JISY07001A as tb1"
        ' gikbn1 is pasted into the SQL as a literal, so the database sees "0 = 0" or "1 = 1" and
        ' only one branch can hold. With 0, only the row whose HCD equals InsurerNumber is chosen.
        ' With 1, every HCD whose 保険者マスタ row has SEL = 1 is chosen, and a missing master row gives
        ' a null comparison that excludes it. Any other gikbn1 matches nothing, so the method
        ' returns True having updated no rows. For example, PrefectureNumber 13 and InsurerNumber
        ' 5 produce "tb1.TCD = 13" and "tb1.HCD = 5". HCD is also limited to 1 through 299, since
        ' 001 is numeric.
        wkSQL = wkSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & " " & gikbn1.ToString & "" & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)" & " " & " = 1 " & " and " & " " & gikbn1.ToString & "" & "= 1))" & " and " & " tb1.HCD between 001 and 299 "

        ' The Try covers both the SELECT and every per-row UPDATE, so a failure on any row ends
        ' the whole run.
        Try
            ' The reader returned here stays open across the loop and is the only source of row
            ' values; the UPDATEs run through the separate ExecuteSql call on the same _database
            ' object.
            dr = _database.ExecuteSql2(wkSQL)

            ' With no matching rows, the loop is skipped and the method still returns True, so an
            ' empty selection is treated as success.
            If dr.HasRows = True Then
                ' Do Until dr.Read <> True keeps looping while Read returns True. The first Read
                ' moves onto the first row, and the loop ends after the last row.
                Do Until dr.Read <> True

                    ' 年度                                        NENDO 
                    Dim tb1_NENDO As Date = CDate(dr("tb1_NENDO"))

                    ' w11 is filled by Refer2 against JISY082 with the expression text
                    ' J0011-J0015+J0071-J0075+J0171-J0175. The filter uses this row's key: NENDO
                    ' quoted and TCD and HCD unquoted, the same quoting as the outer WHERE. For a
                    ' row with TCD 13 and HCD 5, the filter reads NENDO = '<row NENDO>' And TCD =
                    ' 13 And HCD = 5.
                    Dim w11 As Decimal '①（J1021）
                    ' w31 uses the same JISY082 table and row key with the longer five-pair
                    ' expression text. It is written to J1031 and feeds J1211 and J1215.
                    Dim w31 As Decimal '③（J1031）

                    '①・②・⑥・⑦J1021
                    w11 = Refer2("JISY082", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    '③・④・⑧・⑨・⑩J1031
                    w31 = Refer2("JISY082", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' (1)診療所外来                               J100101
                    Dim J100101 As String = dr("tb1_J100101")
                    ' (2)保健予防活動                             J100102
                    Dim J100102 As String = dr("tb1_J100102")
                    ' (3)入院外                                   J100103
                    Dim J100103 As String = dr("tb1_J100103")
                    ' (4)地域包括ケア病棟入院医療管理料           J100104
                    Dim J100104 As String = dr("tb1_J100104")
                    ' (1)訪問診療(該当者)                         J100105
                    Dim J100105 As String = dr("tb1_J100105")
                    ' (2)訪問診療(型)                             J100106
                    Dim J100106 As String = dr("tb1_J100106")
                    ' (3)訪問看護                                 J100107
                    Dim J100107 As String = dr("tb1_J100107")
                    ' (4)訪問薬剤管理指導                         J100108
                    Dim J100108 As String = dr("tb1_J100108")
                    ' (5)訪問歯科衛生指導                         J100109
                    Dim J100109 As String = dr("tb1_J100109")
                    ' (6)居宅療養管理指導                         J100110
                    Dim J100110 As String = dr("tb1_J100110")
                    ' (7)短期入所療養介護                         J100111
                    Dim J100111 As String = dr("tb1_J100111")
                    ' (8)小規模多機能型居宅介護                   J100112
                    Dim J100112 As String = dr("tb1_J100112")
                    ' (9)療養通所介護                             J100113
                    Dim J100113 As String = dr("tb1_J100113")
                    ' (10)看護小規模多機能型居宅介護             J100114
                    Dim J100114 As String = dr("tb1_J100114")
                    ' (11)その他訪問系                            J100115
                    Dim J100115 As String = dr("tb1_J100115")

                    ' 1.診療所外来（Ⅰ～⑮）（千円）               J104101
                    Dim J104101 As Decimal = dr("tb1_J104101")
                    ' 2.訪問診療等（Ⅰ～⑪）（千円）               J104102
                    Dim J104102 As Decimal = dr("tb1_J104102")
                    ' 3.在宅患者訪問看護・指導（Ⅰ～⑮）（千円）   J104103
                    Dim J104103 As Decimal = dr("tb1_J104103")
                    ' 4.入院外（Ⅰ～⑮）（千円）                   J104104
                    Dim J104104 As Decimal = dr("tb1_J104104")
                    ' 5.居宅療養管理指導（千円）                  J104105
                    Dim J104105 As Decimal = dr("tb1_J104105")
                    ' 6.訪問看護療養費（千円）                    J104106
                    Dim J104106 As Decimal = dr("tb1_J104106")
                    ' 7.訪問看護療養費（難病等）（千円）          J104107
                    Dim J104107 As Decimal = dr("tb1_J104107")
                    ' 8.訪問歯科衛生指導料（千円）                J104108
                    Dim J104108 As Decimal = dr("tb1_J104108")
                    ' 9.短期入所療養介護費（千円）                J104109
                    Dim J104109 As Decimal = dr("tb1_J104109")
                    ' 10.訪問看護ステーション（千円）             J104110
                    Dim J104110 As Decimal = dr("tb1_J104110")
                    ' 11.老人訪問看護ステーション（千円）         J104111
                    Dim J104111 As Decimal = dr("tb1_J104111")
                    ' 12.依存症入院外（千円）                     J104112
                    Dim J104112 As Decimal = dr("tb1_J104112")
                    ' 13.療養通所介護費（千円）                   J104113
                    Dim J104113 As Decimal = dr("tb1_J104113")
                    ' 14.地域包括ケア病棟入院医療管理料（千円）   J104114
                    Dim J104114 As Decimal = dr("tb1_J104114")
                    ' 15.入院医療管理料（手術を含む入院は除く,４２－２９外）（千円）J104115
                    Dim J104115 As Decimal = dr("tb1_J104115")

                    ' 1.診療所外来（Ⅰ～⑮）（千円）               J104401
                    ' 2.訪問診療等（Ⅰ～⑪）（千円）               J104402
                    ' 3.在宅患者訪問看護・指導（Ⅰ～⑮）（千円）   J104403
                    ' 4.入院外（Ⅰ～⑮）（千円）                   J104404
                    ' 5.居宅療養管理指導（千円）                  J104405
                    ' 6.訪問看護療養費（千円）                    J104406
                    ' 7.訪問看護療養費（難病等）（千円）          J104407
                    ' 8.訪問歯科衛生指導料（千円）                J104408
                    ' 9.短期入所療養介護費（千円）                J104409
                    ' 10.訪問看護ステーション（千円）             J104410
                    ' 11.老人訪問看護ステーション（千円）         J104411
                    ' 12.依存症入院外（千円）                     J104412
                    ' 13.療養通所介護費（千円）                   J104413
                    ' 14.小規模多機能型居宅介護費（千円）         J104414
                    ' 15.入院医療管理料（千円）                   J104415
                    Dim J104401 As Decimal = dr("tb1_J104401")
                    ' These assignments convert the field value to Decimal. A DBNull or
                    ' non-numeric value throws InvalidCastException here, which the Catch wraps.
                    ' That stops processing of this row and all later ones.
                    Dim J104402 As Decimal = dr("tb1_J104402")
                    Dim J104403 As Decimal = dr("tb1_J104403")
                    Dim J104404 As Decimal = dr("tb1_J104404")
                    Dim J104405 As Decimal = dr("tb1_J104405")
                    Dim J104406 As Decimal = dr("tb1_J104406")
                    Dim J104407 As Decimal = dr("tb1_J104407")
                    Dim J104408 As Decimal = dr("tb1_J104408")
                    Dim J104409 As Decimal = dr("tb1_J104409")
                    Dim J104410 As Decimal = dr("tb1_J104410")
                    Dim J104411 As Decimal = dr("tb1_J104411")
                    Dim J104412 As Decimal = dr("tb1_J104412")
                    Dim J104413 As Decimal = dr("tb1_J104413")
                    Dim J104414 As Decimal = dr("tb1_J104414")
                    Dim J104415 As Decimal = dr("tb1_J104415")

                    ' 1.診療所外来（Ⅰ～⑮）（千円）               J104501
                    Dim J104501 As Decimal = dr("tb1_J104501")
                    ' 2.訪問診療等（Ⅰ～⑪）（千円）               J104502
                    Dim J104502 As Decimal = dr("tb1_J104502")
                    ' 3.在宅患者訪問看護・指導（Ⅰ～⑮）（千円）   J104503
                    Dim J104503 As Decimal = dr("tb1_J104503")
                    ' 4.入院外（Ⅰ～⑮）（千円）                   J104504
                    Dim J104504 As Decimal = dr("tb1_J104504")
                    ' 5.居宅療養管理指導（千円）                  J104505
                    Dim J104505 As Decimal = dr("tb1_J104505")
                    ' 6.訪問看護患者負担（千円）                  J104506
                    Dim J104506 As Decimal = dr("tb1_J104506")
                    ' 7.訪問看護患者負担（難病等）（千円）        J104507
                    Dim J104507 As Decimal = dr("tb1_J104507")
                    ' 8.訪問歯科衛生指導料（千円）                J104508
                    Dim J104508 As Decimal = dr("tb1_J104508")
                    ' 9.短期入所療養介護負担（千円）              J104509
                    Dim J104509 As Decimal = dr("tb1_J104509")
                    ' 10.訪問看護ステーション（千円）             J104510
                    Dim J104510 As Decimal = dr("tb1_J104510")
                    ' 11.老人訪問看護ステーション（千円）         J104511
                    Dim J104511 As Decimal = dr("tb1_J104511")
                    ' 12.依存症入院外（千円）                     J104512
                    Dim J104512 As Decimal = dr("tb1_J104512")
                    ' 13.療養通所介護負担（千円）                 J104513
                    Dim J104513 As Decimal = dr("tb1_J104513")
                    ' 14.地域包括ケア病棟入院医療管理料（千円）   J104514
                    Dim J104514 As Decimal = dr("tb1_J104514")
                    ' 15.入院医療管理料（千円）                   J104515
                    Dim J104515 As Decimal = dr("tb1_J104515")

                    '国保計J1201 ＝(E40＋・・・＋E54)＋(F40＋・・・＋F54)＋(B40＋・・・＋B54)＋(C40＋・・・＋C54)
                    Dim w23 As Decimal = J104101 + J104102 + J104103 + J104104 + J104105 + J104106 +
                                         J104107 + J104108 + J104109 + J104110 + J104111 + J104112 +
                                         J104113 + J104114 + J104115

                    '国保計J1205 ＝(H40＋・・・＋H54)
                    Dim w27 As Decimal = J104501 +
                                         J104502 +
                                         J104503 +
                                         J104504 +
                                         J104505 +
                                         J104506 +
                                         J104507 +
                                         J104508 +
                                         J104509 +
                                         J104510 +
                                         J104511 +
                                         J104512 +
                                         J104513 +
                                         J104514 +
                                         J104515

                    ' w33 mirrors w11 with the same expression text, but it is read from JISY0822
                    ' instead of JISY082. It becomes J2021 and feeds J2211 and J2215.
                    Dim w33 As Decimal '②（J1211）
                    ' w36 mirrors w31 against JISY0822 and becomes J2031.
                    Dim w36 As Decimal '④（J1215）

                    '①・②・⑥・⑦
                    w33 = Refer2("JISY0822", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    '③・④・⑧・⑨・⑩
                    w36 = Refer2("JISY0822", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' (1)訪問診療(現物)                           J200101
                    Dim J200101 As String = dr("tb1_J200101")
                    ' (2)訪問診療(現金)                           J200102
                    Dim J200102 As String = dr("tb1_J200102")
                    ' (3)訪問看護                                 J200103
                    Dim J200103 As String = dr("tb1_J200103")
                    ' (4)訪問薬剤管理指導                         J200104
                    Dim J200104 As String = dr("tb1_J200104")
                    ' (5)訪問歯科衛生指導                         J200105
                    Dim J200105 As String = dr("tb1_J200105")
                    ' (6)居宅療養管理指導                         J200106
                    Dim J200106 As String = dr("tb1_J200106")
                    ' (7)短期入所療養介護                         J200107
                    Dim J200107 As String = dr("tb1_J200107")
                    ' (8)小規模多機能型居宅介護                   J200108
                    Dim J200108 As String = dr("tb1_J200108")
                    ' (9)その他訪問系                             J200109
                    Dim J200109 As String = dr("tb1_J200109")

                    ' 1.診療所外来（Ⅰ～⑮）（千円）               J204101
                    Dim J204101 As Decimal = dr("tb1_J204101")
                    ' 2.訪問診療等（Ⅰ～⑪）（千円）               J204102
                    Dim J204102 As Decimal = dr("tb1_J204102")
                    ' 3.在宅患者訪問看護・指導（Ⅰ～⑮）（千円）   J204103
                    Dim J204103 As Decimal = dr("tb1_J204103")
                    ' 4.入院外（Ⅰ～⑮）（千円）                   J204104
                    Dim J204104 As Decimal = dr("tb1_J204104")
                    ' 5.居宅療養管理指導（千円）                  J204105
                    Dim J204105 As Decimal = dr("tb1_J204105")
                    ' 6.訪問看護療養費（千円）                    J204106
                    Dim J204106 As Decimal = dr("tb1_J204106")
                    ' 7.訪問看護療養費（難病等）（千円）          J204107
                    Dim J204107 As Decimal = dr("tb1_J204107")
                    ' 8.訪問歯科衛生指導料（千円）                J204108
                    Dim J204108 As Decimal = dr("tb1_J204108")
                    ' 9.短期入所療養介護費（千円）                J204109
                    Dim J204109 As Decimal = dr("tb1_J204109")

                    ' 1.診療所外来（Ⅰ～⑮）（千円）               J204401
                    ' 2.訪問診療等（Ⅰ～⑪）（千円）               J204402
                    ' 3.在宅患者訪問看護・指導（Ⅰ～⑮）（千円）   J204403
                    ' 4.入院外（Ⅰ～⑮）（千円）                   J204404
                    ' 5.居宅療養管理指導（千円）                  J204405
                    ' 6.訪問看護療養費（千円）                    J204406
                    ' 7.訪問看護療養費（難病等）（千円）          J204407
                    ' 8.訪問歯科衛生指導料（千円）                J204408
                    ' 9.短期入所療養介護費（千円）                J204409
                    Dim J204401 As Decimal = dr("tb1_J204401")
                    ' As on the 国保 side, these values are read into locals but are not part of any
                    ' total. A null in any of them still throws and aborts the run.
                    Dim J204402 As Decimal = dr("tb1_J204402")
                    Dim J204403 As Decimal = dr("tb1_J204403")
                    Dim J204404 As Decimal = dr("tb1_J204404")
                    Dim J204405 As Decimal = dr("tb1_J204405")
                    Dim J204406 As Decimal = dr("tb1_J204406")
                    Dim J204407 As Decimal = dr("tb1_J204407")
                    Dim J204408 As Decimal = dr("tb1_J204408")
                    Dim J204409 As Decimal = dr("tb1_J204409")

                    ' 1.診療所外来（Ⅰ～⑮）（千円）               J204501
                    Dim J204501 As Decimal = dr("tb1_J204501")
                    ' 2.訪問診療等（Ⅰ～⑪）（千円）               J204502
                    Dim J204502 As Decimal = dr("tb1_J204502")
                    ' 3.在宅患者訪問看護・指導（Ⅰ～⑮）（千円）   J204503
                    Dim J204503 As Decimal = dr("tb1_J204503")
                    ' 4.入院外（Ⅰ～⑮）（千円）                   J204504
                    Dim J204504 As Decimal = dr("tb1_J204504")
                    ' 5.居宅療養管理指導（千円）                  J204505
                    Dim J204505 As Decimal = dr("tb1_J204505")
                    ' 6.訪問看護患者負担（千円）                  J204506
                    Dim J204506 As Decimal = dr("tb1_J204506")
                    ' 7.訪問看護患者負担（難病等）（千円）        J204507
                    Dim J204507 As Decimal = dr("tb1_J204507")
                    ' 8.訪問歯科衛生指導料（千円）                J204508
                    Dim J204508 As Decimal = dr("tb1_J204508")
                    ' 9.短期入所療養介護負担（千円）              J204509
                    Dim J204509 As Decimal = dr("tb1_J204509")

                    '後期計J2201 ＝ (E484＋E491) + (F484＋F491) + (B484＋B491) + (C484＋C491)
                    Dim w57 As Decimal = J204101 +
                                         J204102 +
                                         J204103 +
                                         J204104 +
                                         J204105 +
                                         J204106 +
                                         J204107 +
                                         J204108 +
                                         J204109

                    '後期計J2205 　　=       (H484＋H491)
                    Dim w61 As Decimal = J204501 +
                                         J204502 +
                                         J204503 +
                                         J204504 +
                                         J204505 +
                                         J204506 +
                                         J204507 +
                                         J204508 +
                                         J204509

                    'UPDATEする
                    Dim uSQL As String = "UPDATE JISY07001A SET "
                    ' Every value is appended with &, so each Decimal is turned into text and
                    ' placed directly in the statement; no parameters are used.
                    uSQL = uSQL & " J1021 =  " & w11
                    uSQL = uSQL & ",J1031 =  " & w31
                    ' J1201 is recomputed inline as the same fifteen-term sum already held in w23,
                    ' so changing one without the other would make J1201 and J1211 disagree.
                    uSQL = uSQL & ",J1201 =  " & (J104101 + J104102 + J104103 + J104104 + J104105 + J104106 + J104107 + J104108 + J104109 + J104110 + J104111 + J104112 + J104113 + J104114 + J104115)
                    ' J1205 repeats the fifteen-term sum held in w27.
                    uSQL = uSQL & ",J1205 =  " & (J104501 + J104502 + J104503 + J104504 + J104505 + J104506 + J104507 + J104508 + J104509 + J104510 + J104511 + J104512 + J104513 + J104514 + J104515)
                    ' J1211 adds the two JISY082 results to the J1041xx total. Example: w11 = 10,
                    ' w31 = 5 and w23 = 100 store J1201 = 100 and J1211 = 115.
                    uSQL = uSQL & ",J1211 =  " & (w11 + w31 + w23)
                    ' J1215 uses the same two JISY082 results with the J1045xx total. With w11 =
                    ' 10, w31 = 5 and w27 = 20, J1205 = 20 and J1215 = 35.
                    uSQL = uSQL & ",J1215 =  " & (w11 + w31 + w27)
                    ' J2021 and J2031 take the JISY0822 results directly, as J1021 and J1031 do on
                    ' the 国保 side.
                    uSQL = uSQL & ",J2021 =  " & w33
                    uSQL = uSQL & ",J2031 =  " & w36
                    ' J2201 and J2205 repeat the nine-term sums held in w57 and w61.
                    uSQL = uSQL & ",J2201 =  " & (J204101 + J204102 + J204103 + J204104 + J204105 + J204106 + J204107 + J204108 + J204109)
                    uSQL = uSQL & ",J2205 =  " & (J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509)
                    ' J2211 is w33 + w36 + w57, and J2215 is w33 + w36 + w61. For example, w33 =
                    ' 4, w36 = 6 and w57 = 50 give J2211 = 60.
                    uSQL = uSQL & ",J2211 =  " & (w33 + w36 + w57)
                    uSQL = uSQL & ",J2215 =  " & (w33 + w36 + w61)

                    ' PKSEQ comes from the selected row, so each UPDATE touches exactly the row
                    ' currently under the reader.
                    uSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as it is computed. If a later row throws, this
                    ' method does nothing to undo updates already made for earlier rows.
                    _database.ExecuteSql(uSQL)
                Loop
            End If
            ' Reached only after every selected row has been updated, or when there were none.
            J06005更51 = True
            ' Exit Function leaves with True; the Finally block still runs and disposes the
            ' reader.
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name. The caller receives an exception instead of the False result.
            Throw New Exception("J06005更51 " & ex.Message, ex)
        Finally
            ' dr is Nothing only when ExecuteSql2 itself threw before assignment.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function


End Class
