' Recalculates the summary columns of table JISY07001B for the class's FiscalYear and
' PrefectureNumber. It selects the matching rows, with insurers chosen either by InsurerNumber or
' by the SEL flag in 保険者マスタ. For each row it fetches two aggregate figures per block from JISY083
' (block 9) and JISY0832 (block 10) through Refer2, and sums two groups of row columns per block.
' It then writes twelve derived columns back to the same row by PKSEQ. Updates run one row at a
' time while the reader is still open. Any failure is re-raised with the method name in front of
' the message.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Returns True once every selected row has been updated, including when no row matches. Any
    ''' exception is re-raised rather than turned into False, so a caller never sees False come
    ''' back. gikbn1 picks the insurer filter: 0 means the single InsurerNumber, 1 means every
    ''' insurer flagged in 保険者マスタ.
    ''' </summary>
    Public Function J06006更51(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that Finally can dispose it whether the query succeeded or
        ' failed.
        Dim DR As Odbc.OdbcDataReader = Nothing
        J06006更51 = False
        Dim SQLtxt As String
        ' Each column is given the alias prefix tb1_, and the reader lookups below use those
        ' aliases as keys. Renaming or dropping a column here means changing the matching
        ' DR("tb1_...") key, or the lookup fails at run time.
        SQLtxt = "select "
        SQLtxt &= " tb1.PKSEQ as tb1_PKSEQ" 'PKSEQ
        SQLtxt &= ",tb1.NENDO as tb1_NENDO" '年度
        SQLtxt &= ",tb1.TUKI as tb1_TUKI" '月
        SQLtxt &= ",tb1.TCD as tb1_TCD" '登録者コード
        SQLtxt &= ",tb1.HCD as tb1_HCD" '報告者コード
        SQLtxt &= ",tb1.DIV as tb1_DIV" '区分
        SQLtxt &= ",tb1.CHKKEY as tb1_CHKKEY" 'チェックキー
        ' J1021, J1031, J1201, J1205, J1211 and J1215 are the block 9 columns that the UPDATE
        ' below overwrites, so their selected values are never read.
        SQLtxt &= ",tb1.J1021 as tb1_J1021" '計9_期合計_期首
        SQLtxt &= ",tb1.J1031 as tb1_J1031" '計9_期合計_翌期
        SQLtxt &= ",tb1.J100101 as tb1_J100101" '9_1X_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J100102 as tb1_J100102" '9_1X_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J100103 as tb1_J100103" '9_1X_1X128ｸｱ_理由
        SQLtxt &= ",tb1.J100104 as tb1_J100104" '9_1X_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J100105 as tb1_J100105" '9_1X_1X128ｸｱ_目標
        SQLtxt &= ",tb1.J100106 as tb1_J100106" '9_1X_1X32キ_期首
        SQLtxt &= ",tb1.J100107 as tb1_J100107" '9_1X_1X32キ_当期
        SQLtxt &= ",tb1.J100108 as tb1_J100108" '9_1X_1X32キ_理由
        SQLtxt &= ",tb1.J100109 as tb1_J100109" '9_1X_1X32キ_期末
        SQLtxt &= ",tb1.J100110 as tb1_J100110" '9_1X_1X32キ_目標
        SQLtxt &= ",tb1.J100111 as tb1_J100111" '9_1X_その他_期首
        SQLtxt &= ",tb1.J100112 as tb1_J100112" '9_1X_その他_当期
        SQLtxt &= ",tb1.J100113 as tb1_J100113" '9_1X_その他_理由
        SQLtxt &= ",tb1.J100114 as tb1_J100114" '9_1X_その他_期末
        SQLtxt &= ",tb1.J100115 as tb1_J100115" '9_1X_その他_目標
        SQLtxt &= ",tb1.J100201 as tb1_J100201" '9_1Y_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J100202 as tb1_J100202" '9_1Y_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J100203 as tb1_J100203" '9_1Y_1X128ｸｱ_理由
        SQLtxt &= ",tb1.J100204 as tb1_J100204" '9_1Y_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J100205 as tb1_J100205" '9_1Y_1X128ｸｱ_目標
        SQLtxt &= ",tb1.J100206 as tb1_J100206" '9_1Y_1X32キ_期首
        SQLtxt &= ",tb1.J100207 as tb1_J100207" '9_1Y_1X32キ_当期
        SQLtxt &= ",tb1.J100208 as tb1_J100208" '9_1Y_1X32キ_理由
        SQLtxt &= ",tb1.J100209 as tb1_J100209" '9_1Y_1X32キ_期末
        SQLtxt &= ",tb1.J100210 as tb1_J100210" '9_1Y_1X32キ_目標
        SQLtxt &= ",tb1.J100211 as tb1_J100211" '9_1Y_1Xその他_期首
        SQLtxt &= ",tb1.J100212 as tb1_J100212" '9_1Y_1Xその他_当期
        SQLtxt &= ",tb1.J100213 as tb1_J100213" '9_1Y_1Xその他_理由
        SQLtxt &= ",tb1.J100214 as tb1_J100214" '9_1Y_1Xその他_期末
        SQLtxt &= ",tb1.J100215 as tb1_J100215" '9_1Y_1Xその他_目標
        SQLtxt &= ",tb1.J100301 as tb1_J100301" '9_1Z_1X128デ_期首
        SQLtxt &= ",tb1.J100302 as tb1_J100302" '9_1Z_1X128デ_当期
        SQLtxt &= ",tb1.J100303 as tb1_J100303" '9_1Z_1X128デ_理由
        SQLtxt &= ",tb1.J100304 as tb1_J100304" '9_1Z_1X128デ_期末
        SQLtxt &= ",tb1.J100305 as tb1_J100305" '9_1Z_1X128デ_目標
        SQLtxt &= ",tb1.J100306 as tb1_J100306" '9_1Z_1X32キ_期首
        SQLtxt &= ",tb1.J100307 as tb1_J100307" '9_1Z_1X32キ_当期
        SQLtxt &= ",tb1.J100308 as tb1_J100308" '9_1Z_1X32キ_理由
        SQLtxt &= ",tb1.J100309 as tb1_J100309" '9_1Z_1X32キ_期末
        SQLtxt &= ",tb1.J100310 as tb1_J100310" '9_1Z_1X32キ_目標
        SQLtxt &= ",tb1.J100311 as tb1_J100311" '9_1Zその他_期首
        SQLtxt &= ",tb1.J100312 as tb1_J100312" '9_1Zその他_当期
        SQLtxt &= ",tb1.J100313 as tb1_J100313" '9_1Zその他_理由
        SQLtxt &= ",tb1.J100314 as tb1_J100314" '9_1Zその他_期末
        SQLtxt &= ",tb1.J100315 as tb1_J100315" '9_1Zその他_目標
        SQLtxt &= ",tb1.J100401 as tb1_J100401" '9_1A_1X128ｻﾝﾘﾝ_期首
        SQLtxt &= ",tb1.J100402 as tb1_J100402" '9_1A_1X128ｻﾝﾘﾝ_当期
        SQLtxt &= ",tb1.J100403 as tb1_J100403" '9_1A_1X128ｻﾝﾘﾝ_理由
        SQLtxt &= ",tb1.J100404 as tb1_J100404" '9_1A_1X128ｻﾝﾘﾝ_期末
        SQLtxt &= ",tb1.J100405 as tb1_J100405" '9_1A_1X128ｻﾝﾘﾝ_目標
        SQLtxt &= ",tb1.J100406 as tb1_J100406" '9_1A_1X32キ_期首
        SQLtxt &= ",tb1.J100407 as tb1_J100407" '9_1A_1X32キ_当期
        SQLtxt &= ",tb1.J100408 as tb1_J100408" '9_1A_1X32キ_理由
        SQLtxt &= ",tb1.J100409 as tb1_J100409" '9_1A_1X32キ_期末
        SQLtxt &= ",tb1.J100410 as tb1_J100410" '9_1A_1X32キ_目標
        SQLtxt &= ",tb1.J100411 as tb1_J100411" '9_1A_1Xその他_期首
        SQLtxt &= ",tb1.J100412 as tb1_J100412" '9_1A_1Xその他_当期
        SQLtxt &= ",tb1.J100413 as tb1_J100413" '9_1A_1Xその他_理由
        SQLtxt &= ",tb1.J100414 as tb1_J100414" '9_1A_1Xその他_期末
        SQLtxt &= ",tb1.J100415 as tb1_J100415" '9_1A_1Xその他_目標
        SQLtxt &= ",tb1.J104001 as tb1_J104001" '9_開始_18_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J104002 as tb1_J104002" '9_開始_18_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J104003 as tb1_J104003" '9_開始_18_1X128ｸｱ_理由
        SQLtxt &= ",tb1.J104004 as tb1_J104004" '9_開始_18_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J104005 as tb1_J104005" '9_開始_18_1X128ｸｱ_目標
        SQLtxt &= ",tb1.J104006 as tb1_J104006" '9_開始_18_1X32キ_期首
        SQLtxt &= ",tb1.J104007 as tb1_J104007" '9_開始_18_1X32キ_当期
        SQLtxt &= ",tb1.J104008 as tb1_J104008" '9_開始_18_1X32キ_理由
        SQLtxt &= ",tb1.J104009 as tb1_J104009" '9_開始_18_1X32キ_期末
        SQLtxt &= ",tb1.J104010 as tb1_J104010" '9_開始_18_1X32キ_目標
        SQLtxt &= ",tb1.J104011 as tb1_J104011" '9_開始_18_1Xその他_期首
        SQLtxt &= ",tb1.J104012 as tb1_J104012" '9_開始_18_1Xその他_当期
        SQLtxt &= ",tb1.J104013 as tb1_J104013" '9_開始_18_1Xその他_理由
        SQLtxt &= ",tb1.J104014 as tb1_J104014" '9_開始_18_1Xその他_期末
        SQLtxt &= ",tb1.J104015 as tb1_J104015" '9_開始_18_1Xその他_目標
        ' The fifteen J1041xx columns (開始_6 group) are the ones added together into J1201.
        SQLtxt &= ",tb1.J104101 as tb1_J104101" '9_開始_6_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J104102 as tb1_J104102" '9_開始_6_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J104103 as tb1_J104103" '9_開始_6_1X128ｸｱ_理由
        SQLtxt &= ",tb1.J104104 as tb1_J104104" '9_開始_6_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J104105 as tb1_J104105" '9_開始_6_1X128ｸｱ_目標
        SQLtxt &= ",tb1.J104106 as tb1_J104106" '9_開始_6_1X32キ_期首
        SQLtxt &= ",tb1.J104107 as tb1_J104107" '9_開始_6_1X32キ_当期
        SQLtxt &= ",tb1.J104108 as tb1_J104108" '9_開始_6_1X32キ_理由
        SQLtxt &= ",tb1.J104109 as tb1_J104109" '9_開始_6_1X32キ_期末
        SQLtxt &= ",tb1.J104110 as tb1_J104110" '9_開始_6_1X32キ_目標
        SQLtxt &= ",tb1.J104111 as tb1_J104111" '9_開始_6_1Xその他_期首
        SQLtxt &= ",tb1.J104112 as tb1_J104112" '9_開始_6_1Xその他_当期
        SQLtxt &= ",tb1.J104113 as tb1_J104113" '9_開始_6_1Xその他_理由
        SQLtxt &= ",tb1.J104114 as tb1_J104114" '9_開始_6_1Xその他_期末
        SQLtxt &= ",tb1.J104115 as tb1_J104115" '9_開始_6_1Xその他_目標
        SQLtxt &= ",tb1.J104401 as tb1_J104401" '9_廃崩_18_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J104402 as tb1_J104402" '9_廃崩_18_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J104403 as tb1_J104403" '9_廃崩_18_1X128ｸｱ_理由
        SQLtxt &= ",tb1.J104404 as tb1_J104404" '9_廃崩_18_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J104405 as tb1_J104405" '9_廃崩_18_1X128ｸｱ_目標
        SQLtxt &= ",tb1.J104406 as tb1_J104406" '9_廃崩_18_1X32キ_期首
        SQLtxt &= ",tb1.J104407 as tb1_J104407" '9_廃崩_18_1X32キ_当期
        SQLtxt &= ",tb1.J104408 as tb1_J104408" '9_廃崩_18_1X32キ_理由
        SQLtxt &= ",tb1.J104409 as tb1_J104409" '9_廃崩_18_1X32キ_期末
        SQLtxt &= ",tb1.J104410 as tb1_J104410" '9_廃崩_18_1X32キ_目標
        SQLtxt &= ",tb1.J104411 as tb1_J104411" '9_廃崩_18_1Xその他_期首
        SQLtxt &= ",tb1.J104412 as tb1_J104412" '9_廃崩_18_1Xその他_当期
        SQLtxt &= ",tb1.J104413 as tb1_J104413" '9_廃崩_18_1Xその他_理由
        SQLtxt &= ",tb1.J104414 as tb1_J104414" '9_廃崩_18_1Xその他_期末
        SQLtxt &= ",tb1.J104415 as tb1_J104415" '9_廃崩_18_1Xその他_目標
        ' The fifteen J1045xx columns (廃崩_6 group) are the ones added together into J1205.
        SQLtxt &= ",tb1.J104501 as tb1_J104501" '9_廃崩_6_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J104502 as tb1_J104502" '9_廃崩_6_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J104503 as tb1_J104503" '9_廃崩_6_1X128ｸｱ_理由
        SQLtxt &= ",tb1.J104504 as tb1_J104504" '9_廃崩_6_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J104505 as tb1_J104505" '9_廃崩_6_1X128ｸｱ_目標
        SQLtxt &= ",tb1.J104506 as tb1_J104506" '9_廃崩_6_1X32キ_期首
        SQLtxt &= ",tb1.J104507 as tb1_J104507" '9_廃崩_6_1X32キ_当期
        SQLtxt &= ",tb1.J104508 as tb1_J104508" '9_廃崩_6_1X32キ_理由
        SQLtxt &= ",tb1.J104509 as tb1_J104509" '9_廃崩_6_1X32キ_期末
        SQLtxt &= ",tb1.J104510 as tb1_J104510" '9_廃崩_6_1X32キ_目標
        SQLtxt &= ",tb1.J104511 as tb1_J104511" '9_廃崩_6_1Xその他_期首
        SQLtxt &= ",tb1.J104512 as tb1_J104512" '9_廃崩_6_1Xその他_当期
        SQLtxt &= ",tb1.J104513 as tb1_J104513" '9_廃崩_6_1Xその他_理由
        SQLtxt &= ",tb1.J104514 as tb1_J104514" '9_廃崩_6_1Xその他_期末
        SQLtxt &= ",tb1.J104515 as tb1_J104515" '9_廃崩_6_1Xその他_目標
        SQLtxt &= ",tb1.J1201 as tb1_J1201" '計9_取得_当期
        SQLtxt &= ",tb1.J1205 as tb1_J1205" '計9_取得_目標
        SQLtxt &= ",tb1.J1211 as tb1_J1211" '計9_期末見込額_当期
        SQLtxt &= ",tb1.J1215 as tb1_J1215" '計9_期末見込額_目標
        ' Block 10 keeps three values per item instead of the five used in block 9, so each of its
        ' groups has nine columns rather than fifteen.
        SQLtxt &= ",tb1.J2021 as tb1_J2021" '計10_期合計_期首
        SQLtxt &= ",tb1.J2031 as tb1_J2031" '計10_期合計_翌期
        SQLtxt &= ",tb1.J200101 as tb1_J200101" '10_1V_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J200102 as tb1_J200102" '10_1V_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J200103 as tb1_J200103" '10_1V_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J200104 as tb1_J200104" '10_1V_1X32キ_期首
        SQLtxt &= ",tb1.J200105 as tb1_J200105" '10_1V_1X32キ_当期
        SQLtxt &= ",tb1.J200106 as tb1_J200106" '10_1V_1X32キ_期末
        SQLtxt &= ",tb1.J200107 as tb1_J200107" '10_1V_その他_期首
        SQLtxt &= ",tb1.J200108 as tb1_J200108" '10_1V_その他_当期
        SQLtxt &= ",tb1.J200109 as tb1_J200109" '10_1V_その他_期末
        SQLtxt &= ",tb1.J200201 as tb1_J200201" '10_1W_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J200202 as tb1_J200202" '10_1W_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J200203 as tb1_J200203" '10_1W_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J200204 as tb1_J200204" '10_1W_1X32キ_期首
        SQLtxt &= ",tb1.J200205 as tb1_J200205" '10_1W_1X32キ_当期
        SQLtxt &= ",tb1.J200206 as tb1_J200206" '10_1W_1X32キ_期末
        SQLtxt &= ",tb1.J200207 as tb1_J200207" '10_1W_1Xその他_期首
        SQLtxt &= ",tb1.J200208 as tb1_J200208" '10_1W_1Xその他_当期
        SQLtxt &= ",tb1.J200209 as tb1_J200209" '10_1W_1Xその他_期末
        SQLtxt &= ",tb1.J200301 as tb1_J200301" '10_1X_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J200302 as tb1_J200302" '10_1X_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J200303 as tb1_J200303" '10_1X_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J200304 as tb1_J200304" '10_1X_1X32キ_期首
        SQLtxt &= ",tb1.J200305 as tb1_J200305" '10_1X_1X32キ_当期
        SQLtxt &= ",tb1.J200306 as tb1_J200306" '10_1X_1X32キ_期末
        SQLtxt &= ",tb1.J200307 as tb1_J200307" '10_1X_1Xその他_期首
        SQLtxt &= ",tb1.J200308 as tb1_J200308" '10_1X_1Xその他_当期
        SQLtxt &= ",tb1.J200309 as tb1_J200309" '10_1X_1Xその他_期末
        SQLtxt &= ",tb1.J200401 as tb1_J200401" '10_1Y_1X128ｻﾝﾘﾝ_期首
        SQLtxt &= ",tb1.J200402 as tb1_J200402" '10_1Y_1X128ｻﾝﾘﾝ_当期
        SQLtxt &= ",tb1.J200403 as tb1_J200403" '10_1Y_1X128ｻﾝﾘﾝ_期末
        SQLtxt &= ",tb1.J200404 as tb1_J200404" '10_1Y_1X32キ_期首
        SQLtxt &= ",tb1.J200405 as tb1_J200405" '10_1Y_1X32キ_当期
        SQLtxt &= ",tb1.J200406 as tb1_J200406" '10_1Y_1X32キ_期末
        SQLtxt &= ",tb1.J200407 as tb1_J200407" '10_1Y_1Xその他_期首
        SQLtxt &= ",tb1.J200408 as tb1_J200408" '10_1Y_1Xその他_当期
        SQLtxt &= ",tb1.J200409 as tb1_J200409" '10_1Y_1Xその他_期末
        SQLtxt &= ",tb1.J204001 as tb1_J204001" '10_開始_18_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J204002 as tb1_J204002" '10_開始_18_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J204003 as tb1_J204003" '10_開始_18_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J204004 as tb1_J204004" '10_開始_18_1X32キ_期首
        SQLtxt &= ",tb1.J204005 as tb1_J204005" '10_開始_18_1X32キ_当期
        SQLtxt &= ",tb1.J204006 as tb1_J204006" '10_開始_18_1X32キ_期末
        SQLtxt &= ",tb1.J204007 as tb1_J204007" '10_開始_18_1Xその他_期首
        SQLtxt &= ",tb1.J204008 as tb1_J204008" '10_開始_18_1Xその他_当期
        SQLtxt &= ",tb1.J204009 as tb1_J204009" '10_開始_18_1Xその他_期末
        ' The nine J2041xx columns are added together into J2201.
        SQLtxt &= ",tb1.J204101 as tb1_J204101" '10_開始_6_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J204102 as tb1_J204102" '10_開始_6_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J204103 as tb1_J204103" '10_開始_6_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J204104 as tb1_J204104" '10_開始_6_1X32キ_期首
        SQLtxt &= ",tb1.J204105 as tb1_J204105" '10_開始_6_1X32キ_当期
        SQLtxt &= ",tb1.J204106 as tb1_J204106" '10_開始_6_1X32キ_期末
        SQLtxt &= ",tb1.J204107 as tb1_J204107" '10_開始_6_1Xその他_期首
        SQLtxt &= ",tb1.J204108 as tb1_J204108" '10_開始_6_1Xその他_当期
        SQLtxt &= ",tb1.J204109 as tb1_J204109" '10_開始_6_1Xその他_期末
        SQLtxt &= ",tb1.J204401 as tb1_J204401" '10_廃崩_18_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J204402 as tb1_J204402" '10_廃崩_18_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J204403 as tb1_J204403" '10_廃崩_18_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J204404 as tb1_J204404" '10_廃崩_18_1X32キ_期首
        SQLtxt &= ",tb1.J204405 as tb1_J204405" '10_廃崩_18_1X32キ_当期
        SQLtxt &= ",tb1.J204406 as tb1_J204406" '10_廃崩_18_1X32キ_期末
        SQLtxt &= ",tb1.J204407 as tb1_J204407" '10_廃崩_18_1Xその他_期首
        SQLtxt &= ",tb1.J204408 as tb1_J204408" '10_廃崩_18_1Xその他_当期
        SQLtxt &= ",tb1.J204409 as tb1_J204409" '10_廃崩_18_1Xその他_期末
        ' The nine J2045xx columns are added together into J2205.
        SQLtxt &= ",tb1.J204501 as tb1_J204501" '10_廃崩_6_1X128ｸｱ_期首
        SQLtxt &= ",tb1.J204502 as tb1_J204502" '10_廃崩_6_1X128ｸｱ_当期
        SQLtxt &= ",tb1.J204503 as tb1_J204503" '10_廃崩_6_1X128ｸｱ_期末
        SQLtxt &= ",tb1.J204504 as tb1_J204504" '10_廃崩_6_1X32キ_期首
        SQLtxt &= ",tb1.J204505 as tb1_J204505" '10_廃崩_6_1X32キ_当期
        SQLtxt &= ",tb1.J204506 as tb1_J204506" '10_廃崩_6_1X32キ_期末
        SQLtxt &= ",tb1.J204507 as tb1_J204507" '10_廃崩_6_1Xその他_期首
        SQLtxt &= ",tb1.J204508 as tb1_J204508" '10_廃崩_6_1Xその他_当期
        SQLtxt &= ",tb1.J204509 as tb1_J204509" '10_廃崩_6_1Xその他_期末
        SQLtxt &= ",tb1.J2201 as tb1_J2201" '計10_取得_当期
        SQLtxt &= ",tb1.J2205 as tb1_J2205" '計10_取得_目標
        SQLtxt &= ",tb1.J2211 as tb1_J2211" '計10_期末見込額_当期
        SQLtxt &= ",tb1.J2215 as tb1_J2215" '計10_期末見込額_目標
        SQLtxt &= " from JISY07001B as tb1"
        ' FiscalYear is quoted as a string, while PrefectureNumber, InsurerNumber and gikbn1 are
        ' inserted as bare numbers. The OR chooses between two modes. With gikbn1 = 0, only the
        ' row for InsurerNumber passes. With gikbn1 = 1, every insurer whose 保険者マスタ row for the
        ' same TCD and HCD has SEL = 1 passes. An insurer with no master row yields NULL, which
        ' fails the comparison. With any other gikbn1, both branches are false, so no row is
        ' selected. The numeric range 001–299 keeps HCD between 1 and 299 inclusive in every mode.
        SQLtxt &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 " '国健保追加
        Try
            Dim UpdSQLtxt As String
            ' The reader stays open for the whole loop, and the per-row UPDATEs go through a
            ' separate call, ExecuteSql.
            DR = _database.ExecuteSql2(SQLtxt)
            ' With no matching rows, the loop is skipped and the method still reports success.
            If DR.HasRows Then
                While DR.Read
                    Dim y As Date = DR("tb1_NENDO")
                    ' Refer2 is given a table, an arithmetic expression over its columns, and a
                    ' condition built from this row's NENDO, TCD and HCD. Its result becomes J1021
                    ' and feeds both J1211 and J1215. For example, J0011=50, J0015=10, J0071=30,
                    ' J0075=5, J0171=0 and J0175=0 give 50-10+30-5+0-0 = 65.
                    Dim J0083 As Decimal = Refer2("JISY083", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = " & "'" & DR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR("tb1_TCD") & " And " & "HCD" & " = " & DR("tb1_HCD"), "")
                    ' Same lookup on JISY083 with the second expression, which pairs five column
                    ' differences. The result becomes J1031 and is also added into J1211 and
                    ' J1215.
                    Dim J0085 As Decimal = Refer2("JISY083", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = " & "'" & DR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR("tb1_TCD") & " And " & "HCD" & " = " & DR("tb1_HCD"), "")
                    Dim t091_J100101 As String = DR("tb1_J100101")
                    Dim t091_J100102 As String = DR("tb1_J100102")
                    Dim t091_J100103 As String = DR("tb1_J100103")
                    Dim t091_J100104 As String = DR("tb1_J100104")
                    Dim t091_J100105 As String = DR("tb1_J100105")
                    Dim t091_J100106 As String = DR("tb1_J100106")
                    Dim t091_J100107 As String = DR("tb1_J100107")
                    Dim t091_J100108 As String = DR("tb1_J100108")
                    Dim t091_J100109 As String = DR("tb1_J100109")
                    Dim t091_J100110 As String = DR("tb1_J100110")
                    Dim t091_J100111 As String = DR("tb1_J100111")
                    Dim t091_J100112 As String = DR("tb1_J100112")
                    Dim t091_J100113 As String = DR("tb1_J100113")
                    Dim t091_J100114 As String = DR("tb1_J100114")
                    Dim t091_J100115 As String = DR("tb1_J100115")
                    ' Reading a column into a Decimal throws InvalidCastException when the value
                    ' is DBNull. That ends the run through the Catch below, and earlier rows keep
                    ' their updates.
                    Dim k4101y091 As Decimal = DR("tb1_J104101")
                    Dim k4102y091 As Decimal = DR("tb1_J104102")
                    Dim k4103y091 As Decimal = DR("tb1_J104103")
                    Dim k4104y091 As Decimal = DR("tb1_J104104")
                    Dim k4105y091 As Decimal = DR("tb1_J104105")
                    Dim k4106y091 As Decimal = DR("tb1_J104106")
                    Dim k4107y091 As Decimal = DR("tb1_J104107")
                    Dim k4108y091 As Decimal = DR("tb1_J104108")
                    Dim k4109y091 As Decimal = DR("tb1_J104109")
                    Dim k4110y091 As Decimal = DR("tb1_J104110")
                    Dim k4111y091 As Decimal = DR("tb1_J104111")
                    Dim k4112y091 As Decimal = DR("tb1_J104112")
                    Dim k4113y091 As Decimal = DR("tb1_J104113")
                    Dim k4114y091 As Decimal = DR("tb1_J104114")
                    Dim k4115y091 As Decimal = DR("tb1_J104115")
                    Dim k4401y091 As Decimal = DR("tb1_J104401")
                    Dim k4402y091 As Decimal = DR("tb1_J104402")
                    Dim k4403y091 As Decimal = DR("tb1_J104403")
                    Dim k4404y091 As Decimal = DR("tb1_J104404")
                    Dim k4405y091 As Decimal = DR("tb1_J104405")
                    Dim k4406y091 As Decimal = DR("tb1_J104406")
                    Dim k4407y091 As Decimal = DR("tb1_J104407")
                    Dim k4408y091 As Decimal = DR("tb1_J104408")
                    Dim k4409y091 As Decimal = DR("tb1_J104409")
                    Dim k4410y091 As Decimal = DR("tb1_J104410")
                    Dim k4411y091 As Decimal = DR("tb1_J104411")
                    Dim k4412y091 As Decimal = DR("tb1_J104412")
                    Dim k4413y091 As Decimal = DR("tb1_J104413")
                    Dim k4414y091 As Decimal = DR("tb1_J104414")
                    Dim k4415y091 As Decimal = DR("tb1_J104415")
                    Dim k4501y091 As Decimal = DR("tb1_J104501")
                    Dim k4502y091 As Decimal = DR("tb1_J104502")
                    Dim k4503y091 As Decimal = DR("tb1_J104503")
                    Dim k4504y091 As Decimal = DR("tb1_J104504")
                    Dim k4505y091 As Decimal = DR("tb1_J104505")
                    Dim k4506y091 As Decimal = DR("tb1_J104506")
                    Dim k4507y091 As Decimal = DR("tb1_J104507")
                    Dim k4508y091 As Decimal = DR("tb1_J104508")
                    Dim k4509y091 As Decimal = DR("tb1_J104509")
                    Dim k4510y091 As Decimal = DR("tb1_J104510")
                    Dim k4511y091 As Decimal = DR("tb1_J104511")
                    Dim k4512y091 As Decimal = DR("tb1_J104512")
                    Dim k4513y091 As Decimal = DR("tb1_J104513")
                    Dim k4514y091 As Decimal = DR("tb1_J104514")
                    Dim k4515y091 As Decimal = DR("tb1_J104515")
                    ' Adds the fifteen J1041xx values read above. For example, if only J104101=3
                    ' and J104106=2 are non-zero, J01091 = 5.
                    Dim J01091 As Decimal = k4101y091 + k4102y091 + k4103y091 + k4104y091 + k4105y091 + k4106y091 + k4107y091 + k4108y091 + k4109y091 + k4110y091 + k4111y091 + k4112y091 + k4113y091 + k4114y091 + k4115y091 'J1201取得当期
                    ' The J1045xx values are added in the same way. The J1044xx values read above
                    ' are not part of either sum.
                    Dim J02091 As Decimal = k4501y091 + k4502y091 + k4503y091 + k4504y091 + k4505y091 + k4506y091 + k4507y091 + k4508y091 + k4509y091 + k4510y091 + k4511y091 + k4512y091 + k4513y091 + k4514y091 + k4515y091 'J1205取得目標
                    ' Same two expressions as the JISY083 lookups, but against JISY0832, giving
                    ' the block 10 counterparts J2021 and J2031.
                    Dim J0083_2 As Decimal = Refer2("JISY0832", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = " & "'" & DR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR("tb1_TCD") & " And " & "HCD" & " = " & DR("tb1_HCD"), "")
                    Dim J0085_2 As Decimal = Refer2("JISY0832", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = " & "'" & DR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & DR("tb1_TCD") & " And " & "HCD" & " = " & DR("tb1_HCD"), "")
                    Dim t092_J200101 As String = DR("tb1_J200101")
                    Dim t092_J200102 As String = DR("tb1_J200102")
                    Dim t092_J200103 As String = DR("tb1_J200103")
                    Dim t092_J200104 As String = DR("tb1_J200104")
                    Dim t092_J200105 As String = DR("tb1_J200105")
                    Dim t092_J200106 As String = DR("tb1_J200106")
                    Dim t092_J200107 As String = DR("tb1_J200107")
                    Dim t092_J200108 As String = DR("tb1_J200108")
                    Dim t092_J200109 As String = DR("tb1_J200109")
                    ' Only the first nine columns of each block 10 group exist, so the loops over
                    ' groups are shorter than in block 9.
                    Dim k4101y092 As Decimal = DR("tb1_J204101")
                    Dim k4102y092 As Decimal = DR("tb1_J204102")
                    Dim k4103y092 As Decimal = DR("tb1_J204103")
                    Dim k4104y092 As Decimal = DR("tb1_J204104")
                    Dim k4105y092 As Decimal = DR("tb1_J204105")
                    Dim k4106y092 As Decimal = DR("tb1_J204106")
                    Dim k4107y092 As Decimal = DR("tb1_J204107")
                    Dim k4108y092 As Decimal = DR("tb1_J204108")
                    Dim k4109y092 As Decimal = DR("tb1_J204109")
                    Dim k4401y092 As Decimal = DR("tb1_J204401")
                    Dim k4402y092 As Decimal = DR("tb1_J204402")
                    Dim k4403y092 As Decimal = DR("tb1_J204403")
                    Dim k4404y092 As Decimal = DR("tb1_J204404")
                    Dim k4405y092 As Decimal = DR("tb1_J204405")
                    Dim k4406y092 As Decimal = DR("tb1_J204406")
                    Dim k4407y092 As Decimal = DR("tb1_J204407")
                    Dim k4408y092 As Decimal = DR("tb1_J204408")
                    Dim k4409y092 As Decimal = DR("tb1_J204409")
                    Dim k4501y092 As Decimal = DR("tb1_J204501")
                    Dim k4502y092 As Decimal = DR("tb1_J204502")
                    Dim k4503y092 As Decimal = DR("tb1_J204503")
                    Dim k4504y092 As Decimal = DR("tb1_J204504")
                    Dim k4505y092 As Decimal = DR("tb1_J204505")
                    Dim k4506y092 As Decimal = DR("tb1_J204506")
                    Dim k4507y092 As Decimal = DR("tb1_J204507")
                    Dim k4508y092 As Decimal = DR("tb1_J204508")
                    Dim k4509y092 As Decimal = DR("tb1_J204509")
                    ' Sum of the nine J2041xx values. It becomes J2201 and is added into J2211.
                    Dim J11092 As Decimal = k4101y092 + k4102y092 + k4103y092 + k4104y092 + k4105y092 + k4106y092 + k4107y092 + k4108y092 + k4109y092 'J2201取得当期
                    ' Sum of the nine J2045xx values. It becomes J2205 and is added into J2215.
                    Dim J12092 As Decimal = k4501y092 + k4502y092 + k4503y092 + k4504y092 + k4505y092 + k4506y092 + k4507y092 + k4508y092 + k4509y092 'J2205取得目標

                    '定数項目なし

                    'ＵＰＤＡＴＥ
                    UpdSQLtxt = "UPDATE JISY07001B SET "
                    ' The decimals are appended straight into the SQL text without quotes, so each
                    ' must render as a plain numeric literal.
                    UpdSQLtxt &= " J1021 =  " & J0083
                    UpdSQLtxt &= ",J1031 =  " & J0085
                    UpdSQLtxt &= ",J1201 =  " & J01091
                    UpdSQLtxt &= ",J1205 =  " & J02091
                    ' In VB, + binds tighter than &, so the three terms are added before the text
                    ' is appended. For example, J0083=65, J0085=20 and J01091=5 write J1211 = 90.
                    UpdSQLtxt &= ",J1211 =  " & J0083 + J0085 + J01091
                    ' Shares the two lookup terms with J1211 and differs only in the third term.
                    ' With J0083=65, J0085=20 and J02091=7, it writes 92.
                    UpdSQLtxt &= ",J1215 =  " & J0083 + J0085 + J02091
                    ' Block 10 follows the same pattern as block 9, using the JISY0832 lookups and
                    ' the J204 group sums.
                    UpdSQLtxt &= ",J2021 =  " & J0083_2
                    UpdSQLtxt &= ",J2031 =  " & J0085_2
                    UpdSQLtxt &= ",J2201 =  " & J11092
                    UpdSQLtxt &= ",J2205 =  " & J12092
                    ' For example, J0083_2=40, J0085_2=10 and J11092=4 write J2211 = 54.
                    UpdSQLtxt &= ",J2211 =  " & J0083_2 + J0085_2 + J11092
                    UpdSQLtxt &= ",J2215 =  " & J0083_2 + J0085_2 + J12092

                    ' PKSEQ from the current reader row targets exactly the row whose values were
                    ' just read. On a String, += concatenates the same way & does.
                    UpdSQLtxt += " where PKSEQ = " & DR("tb1_PKSEQ") & ";"
                    ' Each row is written immediately inside the loop, before the next row is
                    ' read.
                    _database.ExecuteSql(UpdSQLtxt)
                End While
            End If
            ' Reached only after the loop finishes without an exception.
            J06006更51 = True
        Catch ex As Exception
            ' Prefixes the method name so the caller can tell which recalculation failed. The
            ' original exception is kept as the inner exception.
            Throw New Exception("J06006更51 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a cast or an
            ' UPDATE throws partway through the rows.
            If DR IsNot Nothing Then DR.Dispose()
        End Try
    End Function

End Class
