Imports System.Data.Odbc
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' ・GETUC０更42_AK ：B3A54128876CNH1」(DB名：BRINOVAN3.KOJIN.GETUC0_AK)に登録されている　
    '''　                     当月の国保者別明細データのうち、全ての＜統括者コード＞＝＜『画面ID：B3A54028870CNN1」＞に登録されている＜統括者コード＞　かつ、　
    '''　                     ＜被保険者コード＞＝＜『画面ID：B3A54028870CNN1」＞に登録されている＜被保険者コード＞のレコードに対して以下の通り更新する。
    ''' </summary>
    Public Function GC0更42_AK(ByVal g保険者選択 As Integer) As Boolean

        ' DR starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before disposing it.
        Dim DR As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim WK_SQL As String = ""

        WK_SQL = "select "

        'tb1 GETUC0_AK
        WK_SQL &= " tb1.NENDO as tb1_NENDO" '年度
        WK_SQL &= ",tb1.TUKI as tb1_TUKI" '診療年月
        WK_SQL &= ",tb1.TCD as tb1_TCD" '統括者コード
        WK_SQL &= ",tb1.HCD as tb1_HCD" '被保険者コード
        WK_SQL &= ",tb1.DIV as tb1_DIV" '異動識別
        WK_SQL &= ",tb1.CHKKEY as tb1_CHKKEY" '固有キー項目
        WK_SQL &= ",tb1.G0C348 as tb1_G0C348" '予防接種・予診票作成料県外件数
        WK_SQL &= ",tb1.G0C349 as tb1_G0C349" '予防接種・予診票作成料1～20人
        WK_SQL &= ",tb1.G0C350 as tb1_G0C350" '予防接種・予診票作成料21～50人
        WK_SQL &= ",tb1.G0C031 as tb1_G0C031" '予防接種・予診票作成料51～100人
        WK_SQL &= ",tb1.G0C032 as tb1_G0C032" '予防接種・予診票作成料101人～
        WK_SQL &= ",tb1.G0C151 as tb1_G0C151" '予防接種・予診票作成料病床10～中診療所
        WK_SQL &= ",tb1.G0C033 as tb1_G0C033" '予防接種・予診票作成料病床10～小診療所
        WK_SQL &= ",tb1.G0C034 as tb1_G0C034" '予防接種・予診票作成料病床9以下～発行診療所
        WK_SQL &= ",tb1.G0C035 as tb1_G0C035" '予防接種・予診票作成料遠隔診療料
        WK_SQL &= ",tb1.G0C154 as tb1_G0C154" '予防接種・予診票作成料遠隔診療料-年齢到達保険者補助
        WK_SQL &= ",tb1.G0C036 as tb1_G0C036" '予防接種・予診票作成料計
        WK_SQL &= ",tb1.G0C351 as tb1_G0C351" '特定健診区分負担額合計（県外）
        WK_SQL &= ",tb1.G0C352 as tb1_G0C352" '特定健診区分負担額合計（1～20人）
        WK_SQL &= ",tb1.G0C353 as tb1_G0C353" '特定健診区分負担額合計（21～50人）
        WK_SQL &= ",tb1.G0C037 as tb1_G0C037" '特定健診区分負担額合計（51～100人）
        WK_SQL &= ",tb1.G0C038 as tb1_G0C038" '特定健診区分負担額合計（101人～）
        WK_SQL &= ",tb1.G0C152 as tb1_G0C152" '特定健診区分負担額合計（病床10～中診療所）
        WK_SQL &= ",tb1.G0C039 as tb1_G0C039" '特定健診区分負担額合計（病床10～小診療所）
        WK_SQL &= ",tb1.G0C040 as tb1_G0C040" '特定健診区分負担額合計（病床9以下～発行診療所）
        WK_SQL &= ",tb1.G0C041 as tb1_G0C041" '特定健診区分負担額合計（退割合有）
        WK_SQL &= ",tb1.G0C155 as tb1_G0C155" '特定健診区分負担額合計（退割合有400円）
        WK_SQL &= ",tb1.G0C042 as tb1_G0C042" '特定健診区分負担額合計（第Ⅳ節見直し分）
        WK_SQL &= ",tb1.G0C354 as tb1_G0C354" '特定健診区分負担額合計（７０歳以上）　人数（県外）
        WK_SQL &= ",tb1.G0C355 as tb1_G0C355" '特定健診区分負担額合計（７０歳以上）　人数（1～20人）
        WK_SQL &= ",tb1.G0C356 as tb1_G0C356" '特定健診区分負担額合計（７０歳以上）　人数（21～50人）
        WK_SQL &= ",tb1.G0C043 as tb1_G0C043" '特定健診区分負担額合計（７０歳以上）　人数（51～100人）
        WK_SQL &= ",tb1.G0C044 as tb1_G0C044" '特定健診区分負担額合計（７０歳以上）　人数（101人～）
        WK_SQL &= ",tb1.G0C153 as tb1_G0C153" '特定健診区分負担額合計（７０歳以上）　人数（病床10～中診療所）
        WK_SQL &= ",tb1.G0C045 as tb1_G0C045" '特定健診区分負担額合計（７０歳以上）　人数（病床10～小診療所）
        WK_SQL &= ",tb1.G0C046 as tb1_G0C046" '特定健診区分負担額合計（７０歳以上）　人数（病床9以下～発行診療所）
        WK_SQL &= ",tb1.G0C047 as tb1_G0C047" '特定健診区分負担額合計（７０歳以上）　人数（退割合有）
        WK_SQL &= ",tb1.G0C156 as tb1_G0C156" '特定健診区分負担額合計（７０歳以上）　人数（退割合有400円）
        WK_SQL &= ",tb1.G0C048 as tb1_G0C048" '特定健診区分負担額合計（７０歳以上）　人数（第Ⅳ節見直し分）
        WK_SQL &= ",tb1.G0C357 as tb1_G0C357" '特定健診区分負担額合計（７０歳以上）　金額（県外外）
        WK_SQL &= ",tb1.G0C358 as tb1_G0C358" '特定健診区分負担額合計（７０歳以上・退割合有）　金額（県外内）
        WK_SQL &= ",tb1.G0C049 as tb1_G0C049" '特定健診区分負担額合計（７０歳以上）　金額（1～20人）
        WK_SQL &= ",tb1.G0C050 as tb1_G0C050" '特定健診区分負担額合計（７０歳以上）　金額（21～50人）
        WK_SQL &= ",tb1.G0C051 as tb1_G0C051" '特定健診区分負担額合計（７０歳以上）　金額（51～100人）
        WK_SQL &= ",tb1.G0C052 as tb1_G0C052" '特定健診区分負担額合計（７０歳以上）　金額（101人～）
        WK_SQL &= ",tb1.G0C053 as tb1_G0C053" '特定健診区分負担額合計（７０歳以上）　金額（病床10～中診療所）
        WK_SQL &= ",tb1.G0C359 as tb1_G0C359" '特定健診区分負担額合計（７０歳以上・退割合有）　金額（県内外）
        WK_SQL &= ",tb1.G0C360 as tb1_G0C360" '特定健診区分負担額合計（７０歳以上・退割合有）　金額（県内内）
        WK_SQL &= ",tb1.G0C054 as tb1_G0C054" '特定健診区分負担額合計（７０歳以上）　金額（9以下～発行診療所）
        WK_SQL &= ",tb1.G0C055 as tb1_G0C055" '特定健診区分負担額合計（７０歳以上）　金額（退）
        WK_SQL &= ",tb1.G0C056 as tb1_G0C056" '特定健診区分負担額合計（７０歳以上）　金額（退割合有400円）
        WK_SQL &= ",tb1.G0C057 as tb1_G0C057" '特定健診区分負担額合計（７０歳以上）　金額（外）
        WK_SQL &= ",tb1.G0C058 as tb1_G0C058" '特定健診区分負担額合計（７０歳以上・退割合有）　金額（一内外）
        WK_SQL &= ",tb1.G0C361 as tb1_G0C361" '特定健診区分負担額合計（情報連携結果）　費用額合計（外）
        WK_SQL &= ",tb1.G0C362 as tb1_G0C362" '特定健診区分負担額合計（情報連携結果）　費用額合計（内）
        WK_SQL &= ",tb1.G0C059 as tb1_G0C059" '特定健診区分負担額合計（人間ドック）　受診件数（県外）
        WK_SQL &= ",tb1.G0C060 as tb1_G0C060" '特定健診区分負担額合計（人間ドック）　受診件数（1～20人）
        WK_SQL &= ",tb1.G0C061 as tb1_G0C061" '特定健診区分負担額合計（人間ドック）　受診件数（21～50人）
        WK_SQL &= ",tb1.G0C062 as tb1_G0C062" '特定健診区分負担額合計（人間ドック）　受診件数（51～100人）
        WK_SQL &= ",tb1.G0C063 as tb1_G0C063" '特定健診区分負担額合計（人間ドック）　受診件数（101人～）
        WK_SQL &= ",tb1.G0C363 as tb1_G0C363" '特定健診区分負担額合計（人間ドック）　費用額合計（県外）
        WK_SQL &= ",tb1.G0C364 as tb1_G0C364" '特定健診区分負担額合計（人間ドック）　費用額合計（1～20人）
        WK_SQL &= ",tb1.G0C365 as tb1_G0C365" '特定健診区分負担額合計（人間ドック）　費用額合計（21～50人）
        WK_SQL &= ",tb1.G0C157 as tb1_G0C157" '特定健診区分負担額合計（人間ドック）　費用額合計（51～100人）
        WK_SQL &= ",tb1.G0C158 as tb1_G0C158" '特定健診区分負担額合計（人間ドック）　費用額合計（101人～）
        WK_SQL &= ",tb1.G0C159 as tb1_G0C159" '特定健診区分負担額合計（人間ドック）　費用額合計（病床10～中診療所）
        WK_SQL &= ",tb1.G0C160 as tb1_G0C160" '特定健診区分負担額合計（人間ドック）　費用額合計（病床10～小診療所）
        WK_SQL &= ",tb1.G0C161 as tb1_G0C161" '特定健診区分負担額合計（人間ドック）　費用額合計（病床9以下～発行診療所）
        WK_SQL &= ",tb1.G0C162 as tb1_G0C162" '特定健診区分負担額合計（人間ドック）　費用額合計（退）
        WK_SQL &= ",tb1.G0C163 as tb1_G0C163" '特定健診区分負担額合計（人間ドック）　費用額合計（外）
        WK_SQL &= ",tb1.G0C366 as tb1_G0C366" '特定健診区分負担額合計（人間ドック）　委託料ID-1（県外）
        WK_SQL &= ",tb1.G0C367 as tb1_G0C367" '特定健診区分負担額合計（人間ドック）　委託料ID-1（県内内）
        WK_SQL &= ",tb1.G0C368 as tb1_G0C368" '特定健診区分負担額合計（人間ドック）　委託料ID-1（県内外）
        WK_SQL &= ",tb1.G0C164 as tb1_G0C164" '特定健診区分負担額合計（人間ドック）　委託料ID-1（病床9以下～発行診療所）
        WK_SQL &= ",tb1.G0C165 as tb1_G0C165" '特定健診区分負担額合計（人間ドック）　委託料ID-1（退）
        WK_SQL &= ",tb1.G0C166 as tb1_G0C166" '特定健診区分負担額合計（人間ドック）　委託料ID-1（退割合有400円）
        WK_SQL &= ",tb1.G0C167 as tb1_G0C167" '特定健診区分負担額合計（人間ドック）　委託料ID-1（外）
        WK_SQL &= ",tb1.G0C168 as tb1_G0C168" '特定健診区分負担額合計（人間ドック）　委託料ID-1（一内外）
        WK_SQL &= ",tb1.G0C169 as tb1_G0C169" '特定健診区分負担額合計（人間ドック）　委託料ID-1（予防対象者）
        WK_SQL &= ",tb1.G0C170 as tb1_G0C170" '特定健診区分負担額合計（人間ドック）　委託料ID-1（74歳以下）
        WK_SQL &= ",tb1.G0C369 as tb1_G0C369" '特定健診区分負担額合計（人間ドック）　委託料ID-1（75歳以上）
        WK_SQL &= ",tb1.G0C370 as tb1_G0C370" '特定健診区分負担額合計（人間ドック）　委託料ID-1（75歳～前期高齢者）
        WK_SQL &= ",tb1.G0C371 as tb1_G0C371" '特定健診区分負担額合計（人間ドック）　委託料ID-1（前期高齢者）
        WK_SQL &= ",tb1.G0C171 as tb1_G0C171" '特定健診区分負担額合計（人間ドック）　委託料ID-1（65歳以上～前期高齢者）
        WK_SQL &= ",tb1.G0C172 as tb1_G0C172" '特定健診区分負担額合計（人間ドック）　委託料ID-1（65歳以上）
        WK_SQL &= ",tb1.G0C173 as tb1_G0C173" '特定健診区分負担額合計（人間ドック）　委託料ID-1（74歳以下・65歳以上以外）
        WK_SQL &= ",tb1.G0C174 as tb1_G0C174" '特定健診区分負担額合計（人間ドック）　委託料ID-2（74歳以下）
        WK_SQL &= ",tb1.G0C175 as tb1_G0C175" '特定健診区分負担額合計（人間ドック）　委託料ID-2（65歳以上）
        WK_SQL &= ",tb1.G0C176 as tb1_G0C176" '特定健診区分負担額合計（人間ドック）　委託料ID-2（74歳以下・65歳以上以外）
        WK_SQL &= ",tb1.G0C177 as tb1_G0C177" '特定健診                       -後期以外）
        WK_SQL &= ",tb1.G0C064 as tb1_G0C064" '特定健診区分負担額合計（人間ドック）　検体提出件数（一般内）
        WK_SQL &= ",tb1.G0C105 as tb1_G0C105" '特定健診区分負担額合計（人間ドック）　検体提出件数（一般内訳-特定健診未受診者）
        WK_SQL &= ",tb1.G0C066 as tb1_G0C066" '特定健診区分負担額合計（人間ドック）　検体提出件数（一般内訳-非特定健診対象者（後期）
        WK_SQL &= ",tb1.G0C068 as tb1_G0C068" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期高齢者）
        WK_SQL &= ",tb1.G0C069 as tb1_G0C069" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期％割）
        WK_SQL &= ",tb1.G0C106 as tb1_G0C106" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期高齢者７割）
        WK_SQL &= ",tb1.G0C071 as tb1_G0C071" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期高齢者８割）
        WK_SQL &= ",tb1.G0C073 as tb1_G0C073" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期外）
        WK_SQL &= ",tb1.G0C074 as tb1_G0C074" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期内）
        'tb2 GETUC02_AK
        WK_SQL &= ",tb2.G0C372 as tb2_G0C372" '特定健診区分負担額合計（人間ドック）　予診票作成代（県外）
        WK_SQL &= ",tb2.G0C373 as tb2_G0C373" '特定健診区分負担額合計（人間ドック）　予診票作成代（1～20人）
        WK_SQL &= ",tb2.G0C374 as tb2_G0C374" '特定健診区分負担額合計（人間ドック）　予診票作成代（21～50人）
        WK_SQL &= ",tb2.G0C375 as tb2_G0C375" '特定健診区分負担額合計（人間ドック）　予診票作成代（51～100人）
        WK_SQL &= ",tb2.G0C376 as tb2_G0C376" '特定健診区分負担額合計（人間ドック）　予診票作成代（101人～）
        WK_SQL &= ",tb2.G0C581 as tb2_G0C581" '特定健診区分負担額合計（人間ドック）　予診票作成代（県外外）
        WK_SQL &= ",tb2.G0C377 as tb2_G0C377" '特定健診区分負担額合計（人間ドック）　予診票作成代（病床10～中診療所）
        WK_SQL &= ",tb2.G0C582 as tb2_G0C582" '特定健診区分負担額合計（人間ドック）　予診票作成代（県外内）
        WK_SQL &= ",tb2.G0C378 as tb2_G0C378" '特定健診区分負担額合計（人間ドック）　予診票作成代（病床9以下～発行診療所）
        WK_SQL &= ",tb2.G0C583 as tb2_G0C583" '特定健診区分負担額合計（人間ドック）　予診票作成代（退）
        WK_SQL &= ",tb2.G0C379 as tb2_G0C379" '特定健診区分負担額合計（人間ドック）　予診票作成代（退割合有400円）
        WK_SQL &= ",tb2.G0C380 as tb2_G0C380" '特定健診区分負担額合計（人間ドック）　委託料ID-2（予防対象者）
        WK_SQL &= ",tb2.G0C381 as tb2_G0C381" '特定健診区分負担額合計（人間ドック）　委託料ID-2（74歳以下）
        WK_SQL &= ",tb2.G0C382 as tb2_G0C382" '特定健診区分負担額合計（人間ドック）　委託料ID-2（75歳以上）
        WK_SQL &= ",tb2.G0C383 as tb2_G0C383" '特定健診区分負担額合計（人間ドック）　委託料ID-2（75歳～前期高齢者）
        WK_SQL &= ",tb2.G0C384 as tb2_G0C384" '特定健診区分負担額合計（人間ドック）　委託料ID-2（前期高齢者）
        WK_SQL &= ",tb2.G0C385 as tb2_G0C385" '特定健診区分負担額合計（人間ドック）　委託料ID-2（65歳以上～前期高齢者）
        WK_SQL &= ",tb2.G0C386 as tb2_G0C386" '特定健診区分負担額合計（人間ドック）　委託料ID-2（65歳以上）
        WK_SQL &= ",tb2.G0C387 as tb2_G0C387" '特定健診区分負担額合計（人間ドック）　委託料ID-2（74歳以下・65歳以上以外）
        WK_SQL &= ",tb2.G0C388 as tb2_G0C388" '特定健診区分負担額合計（人間ドック）　委託料ID-3（74歳以下）
        WK_SQL &= ",tb2.G0C389 as tb2_G0C389" '特定健診区分負担額合計（人間ドック）　委託料ID-3（65歳以上）
        WK_SQL &= ",tb2.G0C390 as tb2_G0C390" '特定健診区分負担額合計（人間ドック）　委託料ID-3（74歳以下・65歳以上以外）
        WK_SQL &= ",tb2.G0C391 as tb2_G0C391" '特定健診区分負担額合計（人間ドック）　委託料ID-3（後期％割計）
        WK_SQL &= ",tb2.G0C392 as tb2_G0C392" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期高齢者計）
        WK_SQL &= ",tb2.G0C584 as tb2_G0C584" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期外-特保対象）
        WK_SQL &= ",tb2.G0C393 as tb2_G0C393" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期計）
        WK_SQL &= ",tb2.G0C585 as tb2_G0C585" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期7/10内訳-8/10対象外）
        WK_SQL &= ",tb2.G0C394 as tb2_G0C394" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期7/10内-700円）
        WK_SQL &= ",tb2.G0C586 as tb2_G0C586" '特定健診区分負担額合計（人間ドック）　検体提出件数（後期内-500円）
        WK_SQL &= ",tb2.G0C395 as tb2_G0C395" '特定健診区分負担額合計（人間ドック）　費用額合計（後期計）
        'tb3 GETUC03_AK
        WK_SQL &= ",tb3.G0C396 as tb3_G0C396" '特定健診区分負担額合計（特定保健指導）　終了件数（初回面接）
        WK_SQL &= ",tb3.G0C397 as tb3_G0C397" '特定健診区分負担額合計（特定保健指導）　終了件数（3か月以上経過後）
        WK_SQL &= ",tb3.G0C398 as tb3_G0C398" '特定健診区分負担額合計（特定保健指導）　終了件数（無）
        WK_SQL &= ",tb3.G0C399 as tb3_G0C399" '特定健診区分負担額合計（特定保健指導）　該当者数（積極的）
        WK_SQL &= ",tb3.G0C400 as tb3_G0C400" '特定健診区分負担額合計（特定保健指導）　該当者数（積極的支援）
        WK_SQL &= ",tb3.G0C587 as tb3_G0C587" '特定健診区分負担額合計（特定保健指導）　該当者数（積極的・外）
        WK_SQL &= ",tb3.G0C401 as tb3_G0C401" '特定健診区分負担額合計（特定保健指導）　該当者数（動機付け支援）
        WK_SQL &= ",tb3.G0C588 as tb3_G0C588" '特定健診区分負担額合計（特定保健指導）　該当者数（動機付け支援・外）
        WK_SQL &= ",tb3.G0C402 as tb3_G0C402" '特定健診区分負担額合計（特定保健指導）　該当者数（その他の指導）
        WK_SQL &= ",tb3.G0C589 as tb3_G0C589" '特定健診区分負担額合計（特定保健指導）　該当者数（その他の指導・1月）
        WK_SQL &= ",tb3.G0C403 as tb3_G0C403" '特定健診区分負担額合計（特定保健指導）　該当者数（その他の指導・9月）
        WK_SQL &= ",tb3.G0C404 as tb3_G0C404" '特定健診区分負担額合計（特定保健指導）　該当者数（その他の指導・3月）
        WK_SQL &= ",tb3.G0C405 as tb3_G0C405" '特定健診区分負担額合計（特定保健指導）　該当者数（情報提供）
        WK_SQL &= ",tb3.G0C406 as tb3_G0C406" '特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（その他の指導計　　 　　　　　60歳～64歳）
        WK_SQL &= ",tb3.G0C407 as tb3_G0C407" '特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成含む　　　　　 　70歳以上　 　　外）
        WK_SQL &= ",tb3.G0C408 as tb3_G0C408" '特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成　　　　　　　　  後期外）
        WK_SQL &= ",tb3.G0C409 as tb3_G0C409" '特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成　　　　　　　　  後期内）
        WK_SQL &= ",tb3.G0C410 as tb3_G0C410" '特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成　　　　　　　　  後期計）
        WK_SQL &= ",tb3.G0C411 as tb3_G0C411" '特定健診区分負担額合計（特定保健指導）　該当者数（計）
        WK_SQL &= ",tb3.G0C412 as tb3_G0C412" '特定健診区分負担額合計（特定保健指導）　費用額（外）
        WK_SQL &= ",tb3.G0C413 as tb3_G0C413" '特定健診区分負担額合計（特定保健指導）　費用額（内）
        WK_SQL &= ",tb3.G0C414 as tb3_G0C414" '特定健診区分負担額合計（特定保健指導）　費用額（計）
        WK_SQL &= ",tb3.G0C415 as tb3_G0C415" '特定健診区分負担額合計（特定保健指導）　費用額計　人数（一般外）
        WK_SQL &= ",tb3.G0C416 as tb3_G0C416" '特定健診区分負担額合計（特定保健指導）　費用額計　人数（一般内）
        WK_SQL &= ",tb3.G0C590 as tb3_G0C590" '特定健診区分負担額合計（特定保健指導）　費用額計　人数（後期外）
        WK_SQL &= ",tb3.G0C417 as tb3_G0C417" '特定健診区分負担額合計（特定保健指導）　費用額計　人数（後期内）
        WK_SQL &= ",tb3.G0C591 as tb3_G0C591" '特定健診区分負担額合計（特定保健指導）　費用額計　人数（後)）
        WK_SQL &= ",tb3.G0C418 as tb3_G0C418" '特定健診区分負担額合計（特定保健指導）　金額（計）
        WK_SQL &= ",tb3.G0C592 as tb3_G0C592" '特定健診区分負担額合計（特定保健指導）　介護保険対象者等
        WK_SQL &= ",tb3.G0C419 as tb3_G0C419" '特定健診区分負担額合計（特定保健指導）　していない人
        'tb4 GETUC04_AK
        WK_SQL &= ",tb4.G0C420 as tb4_G0C420" '特定健診区分負担額合計（長期治療）　前期高齢6/10件数（外）
        WK_SQL &= ",tb4.G0C421 as tb4_G0C421" '特定健診区分負担額合計（長期治療）　前期高齢6/10件数（一内）
        WK_SQL &= ",tb4.G0C422 as tb4_G0C422" '特定健診区分負担額合計（長期治療）　前期高齢6/10件数（一二）
        WK_SQL &= ",tb4.G0C423 as tb4_G0C423" '特定健診区分負担額合計（長期治療）　前期高齢6/10件数（他西）
        WK_SQL &= ",tb4.G0C593 as tb4_G0C593" '特定健診区分負担額合計（長期治療）　前期高齢6/10件数（他東）
        WK_SQL &= ",tb4.G0C424 as tb4_G0C424" '特定健診区分負担額合計（他県内）
        WK_SQL &= ",tb4.G0C594 as tb4_G0C594" '特定健診区分負担額合計（後期）
        WK_SQL &= ",tb4.G0C425 as tb4_G0C425" '特定健診区分負担額合計（情報連携結果作成件数）件数（県外外）
        WK_SQL &= ",tb4.G0C426 as tb4_G0C426" '特定健診区分負担額合計（情報連携結果作成件数）件数（県外内）
        WK_SQL &= ",tb4.G0C427 as tb4_G0C427" '特定健診区分負担額合計（情報連携結果作成件数）件数（県内外）
        WK_SQL &= ",tb4.G0C428 as tb4_G0C428" '特定健診区分負担額合計（情報連携結果作成件数）件数（一般外内訳―公告外特定健診対象者）
        WK_SQL &= ",tb4.G0C429 as tb4_G0C429" '特定健診区分負担額合計（情報連携結果作成件数）件数（病床10～中診療所）
        WK_SQL &= ",tb4.G0C430 as tb4_G0C430" '特定健診区分負担額合計（情報連携結果作成件数）件数（病床10～小診療所）
        WK_SQL &= ",tb4.G0C431 as tb4_G0C431" '特定健診区分負担額合計（情報連携結果作成件数）件数（病床9以下～発行診療所）
        WK_SQL &= ",tb4.G0C432 as tb4_G0C432" '特定健診区分負担額合計（情報連携結果作成件数）件数（退）
        WK_SQL &= ",tb4.G0C433 as tb4_G0C433" '特定健診区分負担額合計（情報連携結果作成件数）件数（退割合有400円）
        WK_SQL &= ",tb4.G0C434 as tb4_G0C434" '特定健診区分負担額合計（情報連携結果作成件数）件数（外）
        WK_SQL &= ",tb4.G0C435 as tb4_G0C435" '特定健診区分負担額合計（情報連携結果作成件数）件数（一内外）　　　　　　　　　　　　　　　　　　　　（人間ドック計）
        WK_SQL &= ",tb4.G0C595 as tb4_G0C595" '特定健診区分負担額合計（情報連携結果作成件数）件数（後期外）
        WK_SQL &= ",tb4.G0C436 as tb4_G0C436" '特定健診区分負担額合計（情報連携結果作成件数）件数（後期内）
        WK_SQL &= ",tb4.G0C596 as tb4_G0C596" '特定健診区分負担額合計（情報連携結果作成件数）件数（後期計）
        WK_SQL &= ",tb4.G0C437 as tb4_G0C437" '特定健診区分負担額合計（情報連携結果作成件数）1人当たり単価
        'tb5 GETUC05_AK
        WK_SQL &= ",tb5.G0C559 as tb5_G0C559" '費用額（遠隔診療　電話）　件数
        WK_SQL &= ",tb5.G0C560 as tb5_G0C560" '費用額（遠隔診療　電話）　点数
        WK_SQL &= ",tb5.G0C561 as tb5_G0C561" '費用額（遠隔診療　静止画）　件数
        WK_SQL &= ",tb5.G0C562 as tb5_G0C562" '費用額（遠隔診療　静止画）　点数
        WK_SQL &= ",tb5.G0C563 as tb5_G0C563" '費用額（遠隔診療　動画）　件数
        WK_SQL &= ",tb5.G0C564 as tb5_G0C564" '費用額（遠隔診療　動画）　点数
        WK_SQL &= ",tb5.G0C565 as tb5_G0C565" '費用額（遠隔診療　母子）　件数
        WK_SQL &= ",tb5.G0C566 as tb5_G0C566" '費用額（遠隔診療　母子所）　点数
        WK_SQL &= ",tb5.G0C567 as tb5_G0C567" '費用額（複数現場　小診療所）　件数
        WK_SQL &= ",tb5.G0C568 as tb5_G0C568" '費用額（複数現場　小診療所）　点数
        WK_SQL &= ",tb5.G0C569 as tb5_G0C569" '費用額（複数現場　病床９以下～発行診療所　件数
        WK_SQL &= ",tb5.G0C570 as tb5_G0C570" '費用額（複数現場　病床９以下～発行診療所　点数
        WK_SQL &= ",tb5.G0C571 as tb5_G0C571" '費用額（複数現場　訪問診療）　金額
        WK_SQL &= ",tb5.G0C572 as tb5_G0C572" '費用額（複数現場　他）　金額
        WK_SQL &= ",tb5.G0C573 as tb5_G0C573" '費用額（継続遠隔診療　継続療養指導料）　件数
        WK_SQL &= ",tb5.G0C574 as tb5_G0C574" '費用額（継続遠隔診療　継続療養指導料）　点数
        WK_SQL &= ",tb5.G0C575 as tb5_G0C575" '費用額（継続遠隔診療　育成医療認定）　件数
        WK_SQL &= ",tb5.G0C576 as tb5_G0C576" '費用額（継続遠隔診療　育成医療認定）　点数
        WK_SQL &= ",tb5.G0C577 as tb5_G0C577" '費用額（継続遠隔診療　経過観察）　件数
        WK_SQL &= ",tb5.G0C578 as tb5_G0C578" '費用額（継続遠隔診療　経過観察）　点数
        WK_SQL &= ",tb5.G0C579 as tb5_G0C579" '費用額（継続遠隔診療　栄養指計　件数
        WK_SQL &= ",tb5.G0C580 as tb5_G0C580" '費用額（継続遠隔診療　栄養指達導料）　点数
        WK_SQL &= ",tb5.G0C597 as tb5_G0C597" '費用額（継続遠隔診療　在宅時　栄養指計　件数
        WK_SQL &= ",tb5.G0C598 as tb5_G0C598" '費用額（継続遠隔診療　在宅時　栄養指計　点数
        WK_SQL &= ",tb5.G0C599 as tb5_G0C599" '費用額（継続遠隔診療　情報通信　通常　件数
        WK_SQL &= ",tb5.G0C600 as tb5_G0C600" '費用額（継続遠隔診療　情報通信　通常　点数
        WK_SQL &= ",tb5.G0C601 as tb5_G0C601" '費用額（継続遠隔診療　情報通信　夜間　件数
        WK_SQL &= ",tb5.G0C602 as tb5_G0C602" '費用額（継続遠隔診療　情報通信　　　　　　　　　　　　　　　　　　　　夜間　点数

        ' The tbN_ aliases are the keys the DR(...) lookups below use. Renaming a selected column
        ' means changing the matching lookup too, or the read fails for that row.
        WK_SQL &= " from GETUC0_AK as tb1"
        ' Each join matches on TUKI, TCD and HCD only, the same three columns every UPDATE below
        ' uses in its WHERE clause.
        WK_SQL &= " inner join GETUC02_AK as tb2 on tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        WK_SQL &= " inner join GETUC03_AK as tb3 on tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        WK_SQL &= " inner join GETUC04_AK as tb4 on tb1.TUKI =  tb4.TUKI and tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD"
        WK_SQL &= " inner join GETUC05_AK as tb5 on tb1.TUKI =  tb5.TUKI and tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD"

        ' Only one month, prefecture code and insurer number are selected, taken from this
        ' object's YearMonth, PrefectureCode and InsurerNumber. Because the joins are inner joins,
        ' a key found in GETUC0_AK but missing from any of the other four tables returns no rows,
        ' and nothing is updated.
        WK_SQL &= " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try

            ' The reader stays open for the whole loop, and the UPDATEs below run while it is
            ' still being read.
            DR = _database.ExecuteSql2(WK_SQL)


            ' With no matching rows the loop is skipped, nothing is written, and the method still
            ' reports success.
            If DR.HasRows Then
                ' If a table holds more than one row with the same TUKI, TCD and HCD, the join
                ' returns one reader row per combination. Each pass updates all rows with those
                ' keys, so the sums from the last pass are the ones that remain.
                While DR.Read
                    ' Every input is copied into a local before the first UPDATE, and none of the
                    ' columns read here is written by any of the five statements. Reordering or
                    ' splitting the UPDATEs therefore leaves the totals unchanged. CDec throws on
                    ' a DBNull value, so a NULL in any of these columns stops the method at that
                    ' row.
                    Dim G0C031 As Decimal = CDec(DR("tb1_G0C031"))
                    Dim G0C032 As Decimal = CDec(DR("tb1_G0C032"))
                    Dim G0C033 As Decimal = CDec(DR("tb1_G0C033"))
                    Dim G0C034 As Decimal = CDec(DR("tb1_G0C034"))
                    Dim G0C559 As Decimal = CDec(DR("tb5_G0C559"))
                    Dim G0C035 As Decimal = CDec(DR("tb1_G0C035"))
                    Dim G0C560 As Decimal = CDec(DR("tb5_G0C560"))
                    Dim tb1_G0C043 As Decimal = CDec(DR("tb1_G0C043"))
                    Dim tb1_G0C044 As Decimal = CDec(DR("tb1_G0C044"))
                    Dim tb1_G0C045 As Decimal = CDec(DR("tb1_G0C045"))
                    Dim tb1_G0C046 As Decimal = CDec(DR("tb1_G0C046"))
                    Dim G0C562 As Decimal = CDec(DR("tb5_G0C562"))
                    Dim tb1_G0C047 As Decimal = CDec(DR("tb1_G0C047"))
                    Dim G0C563 As Decimal = CDec(DR("tb5_G0C563"))
                    Dim G0C565 As Decimal = CDec(DR("tb5_G0C565"))
                    Dim G0C566 As Decimal = CDec(DR("tb5_G0C566"))
                    Dim G0C567 As Decimal = CDec(DR("tb5_G0C567"))
                    Dim G0C568 As Decimal = CDec(DR("tb5_G0C568"))
                    Dim G0C569 As Decimal = CDec(DR("tb5_G0C569"))
                    Dim G0C570 As Decimal = CDec(DR("tb5_G0C570"))
                    Dim G0C571 As Decimal = CDec(DR("tb5_G0C571"))
                    Dim G0C573 As Decimal = CDec(DR("tb5_G0C573"))
                    Dim G0C574 As Decimal = CDec(DR("tb5_G0C574"))
                    Dim G0C575 As Decimal = CDec(DR("tb5_G0C575"))
                    Dim G0C576 As Decimal = CDec(DR("tb5_G0C576"))
                    Dim G0C577 As Decimal = CDec(DR("tb5_G0C577"))
                    Dim G0C578 As Decimal = CDec(DR("tb5_G0C578"))
                    Dim G0C579 As Decimal = CDec(DR("tb5_G0C579"))
                    Dim G0C375 As Decimal = CDec(DR("tb2_G0C375"))
                    Dim G0C376 As Decimal = CDec(DR("tb2_G0C376"))
                    Dim G0C581 As Decimal = CDec(DR("tb2_G0C581"))
                    Dim G0C377 As Decimal = CDec(DR("tb2_G0C377"))
                    Dim G0C582 As Decimal = CDec(DR("tb2_G0C582"))
                    Dim G0C378 As Decimal = CDec(DR("tb2_G0C378"))
                    Dim G0C583 As Decimal = CDec(DR("tb2_G0C583"))
                    Dim G0C391 As Decimal = CDec(DR("tb2_G0C391"))
                    Dim G0C392 As Decimal = CDec(DR("tb2_G0C392"))
                    Dim G0C584 As Decimal = CDec(DR("tb2_G0C584"))
                    Dim G0C393 As Decimal = CDec(DR("tb2_G0C393"))
                    Dim G0C585 As Decimal = CDec(DR("tb2_G0C585"))
                    Dim G0C394 As Decimal = CDec(DR("tb2_G0C394"))
                    Dim G0C586 As Decimal = CDec(DR("tb2_G0C586"))
                    Dim G0C399 As Decimal = CDec(DR("tb3_G0C399"))
                    Dim G0C400 As Decimal = CDec(DR("tb3_G0C400"))
                    Dim G0C587 As Decimal = CDec(DR("tb3_G0C587"))
                    Dim G0C401 As Decimal = CDec(DR("tb3_G0C401"))
                    Dim G0C588 As Decimal = CDec(DR("tb3_G0C588"))
                    Dim G0C402 As Decimal = CDec(DR("tb3_G0C402"))
                    Dim G0C589 As Decimal = CDec(DR("tb3_G0C589"))
                    Dim G0C415 As Decimal = CDec(DR("tb3_G0C415"))
                    Dim G0C416 As Decimal = CDec(DR("tb3_G0C416"))
                    Dim G0C590 As Decimal = CDec(DR("tb3_G0C590"))
                    Dim G0C417 As Decimal = CDec(DR("tb3_G0C417"))
                    Dim G0C591 As Decimal = CDec(DR("tb3_G0C591"))
                    Dim G0C418 As Decimal = CDec(DR("tb3_G0C418"))
                    Dim G0C592 As Decimal = CDec(DR("tb3_G0C592"))
                    Dim G0C420 As Decimal = CDec(DR("tb4_G0C420"))
                    Dim G0C421 As Decimal = CDec(DR("tb4_G0C421"))
                    Dim G0C422 As Decimal = CDec(DR("tb4_G0C422"))
                    Dim G0C423 As Decimal = CDec(DR("tb4_G0C423"))
                    Dim G0C593 As Decimal = CDec(DR("tb4_G0C593"))
                    Dim G0C424 As Decimal = CDec(DR("tb4_G0C424"))
                    Dim G0C594 As Decimal = CDec(DR("tb4_G0C594"))
                    Dim G0C432 As Decimal = CDec(DR("tb4_G0C432"))
                    Dim G0C433 As Decimal = CDec(DR("tb4_G0C433"))
                    Dim G0C434 As Decimal = CDec(DR("tb4_G0C434"))
                    Dim G0C435 As Decimal = CDec(DR("tb4_G0C435"))
                    Dim G0C595 As Decimal = CDec(DR("tb4_G0C595"))
                    Dim G0C436 As Decimal = CDec(DR("tb4_G0C436"))
                    Dim G0C596 As Decimal = CDec(DR("tb4_G0C596"))
                    Dim G0C105 As Decimal = CDec(DR("tb1_G0C105"))
                    Dim G0C066 As Decimal = CDec(DR("tb1_G0C066"))
                    Dim G0C599 As Decimal = CDec(DR("tb5_G0C599"))
                    Dim G0C600 As Decimal = CDec(DR("tb5_G0C600"))
                    Dim G0C068 As Decimal = CDec(DR("tb1_G0C068"))
                    Dim G0C106 As Decimal = CDec(DR("tb1_G0C106"))
                    Dim G0C071 As Decimal = CDec(DR("tb1_G0C071"))
                    Dim G0C601 As Decimal = CDec(DR("tb5_G0C601"))
                    Dim G0C602 As Decimal = CDec(DR("tb5_G0C602"))
                    Dim G0C073 As Decimal = CDec(DR("tb1_G0C073"))

                    ' Columns set to a literal 0 are cleared outright. None of them is an input to
                    ' a total in this method, so clearing them does not change any sum written
                    ' here or in the later statements.
                    WK_SQL = "UPDATE GETUC0_AK SET "
                    ' The literal 0 is appended as the text "0".
                    WK_SQL &= " G0C348 =  " & 0 'G0C348:予防接種・予診票作成料県外件数
                    WK_SQL &= ",G0C349 =  " & 0 'G0C349:予防接種・予診票作成料1～20人
                    WK_SQL &= ",G0C350 =  " & 0 'G0C350:予防接種・予診票作成料21～50人
                    WK_SQL &= ",G0C151 =  " & 0 'G0C151:予防接種・予診票作成料病床10～中診療所
                    WK_SQL &= ",G0C154 =  " & 0 'G0C154:予防接種・予診票作成料遠隔診療料-年齢到達保険者補助
                    ' The total is rebuilt only from columns that no UPDATE in this method writes:
                    ' five from this table plus G0C559 and G0C560 from GETUC05_AK. Running the
                    ' method twice therefore stores the same value. Example: 10 + 20 + 0 + 5 + 3 +
                    ' 2 + 40 gives 80.
                    WK_SQL &= ",G0C036 =  " & G0C031 + G0C032 + G0C033 + G0C034 + G0C035 + G0C559 + G0C560 'G0C036:予防接種・予診票作成料計
                    WK_SQL &= ",G0C351 =  " & 0 'G0C351:特定健診区分負担額合計（県外）
                    WK_SQL &= ",G0C352 =  " & 0 'G0C352:特定健診区分負担額合計（1～20人）
                    WK_SQL &= ",G0C353 =  " & 0 'G0C353:特定健診区分負担額合計（21～50人）
                    WK_SQL &= ",G0C037 =  " & 0 'G0C037:特定健診区分負担額合計（51～100人）
                    WK_SQL &= ",G0C038 =  " & 0 'G0C038:特定健診区分負担額合計（101人～）
                    WK_SQL &= ",G0C152 =  " & 0 'G0C152:特定健診区分負担額合計（病床10～中診療所）
                    WK_SQL &= ",G0C039 =  " & 0 'G0C039:特定健診区分負担額合計（病床10～小診療所）
                    WK_SQL &= ",G0C040 =  " & 0 'G0C040:特定健診区分負担額合計（病床9以下～発行診療所）
                    WK_SQL &= ",G0C041 =  " & 0 'G0C041:特定健診区分負担額合計（退割合有）
                    WK_SQL &= ",G0C155 =  " & 0 'G0C155:特定健診区分負担額合計（退割合有400円）
                    WK_SQL &= ",G0C042 =  " & 0 'G0C042:特定健診区分負担額合計（第Ⅳ節見直し分）
                    WK_SQL &= ",G0C354 =  " & 0 'G0C354:特定健診区分負担額合計（７０歳以上）　人数（県外）
                    WK_SQL &= ",G0C355 =  " & 0 'G0C355:特定健診区分負担額合計（７０歳以上）　人数（1～20人）
                    WK_SQL &= ",G0C356 =  " & 0 'G0C356:特定健診区分負担額合計（７０歳以上）　人数（21～50人）
                    WK_SQL &= ",G0C153 =  " & 0 'G0C153:特定健診区分負担額合計（７０歳以上）　人数（病床10～中診療所）
                    WK_SQL &= ",G0C156 =  " & 0 'G0C156:特定健診区分負担額合計（７０歳以上）　人数（退割合有400円）
                    ' The sum uses the five tb1 columns G0C043 to G0C047 plus G0C562 and G0C563
                    ' from GETUC05_AK. None of them is cleared by this statement. Example: 1 + 0 +
                    ' 2 + 0 + 1 + 3 + 3 gives 10.
                    WK_SQL &= ",G0C048 =  " & tb1_G0C043 + tb1_G0C044 + tb1_G0C045 + tb1_G0C046 + tb1_G0C047 + G0C562 + G0C563 'G0C048:特定健診区分負担額合計（７０歳以上）　人数（第Ⅳ節見直し分）
                    WK_SQL &= ",G0C357 =  " & 0 'G0C357:特定健診区分負担額合計（７０歳以上）　金額（県外外）
                    WK_SQL &= ",G0C358 =  " & 0 'G0C358:特定健診区分負担額合計（７０歳以上・退割合有）　金額（県外内）
                    WK_SQL &= ",G0C049 =  " & 0 'G0C049:特定健診区分負担額合計（７０歳以上）　金額（1～20人）
                    WK_SQL &= ",G0C050 =  " & 0 'G0C050:特定健診区分負担額合計（７０歳以上）　金額（21～50人）
                    WK_SQL &= ",G0C051 =  " & 0 'G0C051:特定健診区分負担額合計（７０歳以上）　金額（51～100人）
                    WK_SQL &= ",G0C052 =  " & 0 'G0C052:特定健診区分負担額合計（７０歳以上）　金額（101人～）
                    WK_SQL &= ",G0C053 =  " & 0 'G0C053:特定健診区分負担額合計（７０歳以上）　金額（病床10～中診療所）
                    WK_SQL &= ",G0C359 =  " & 0 'G0C359:特定健診区分負担額合計（７０歳以上・退割合有）　金額（県内外）
                    WK_SQL &= ",G0C360 =  " & 0 'G0C360:特定健診区分負担額合計（７０歳以上・退割合有）　金額（県内内）
                    WK_SQL &= ",G0C054 =  " & 0 'G0C054:特定健診区分負担額合計（７０歳以上）　金額（9以下～発行診療所）
                    WK_SQL &= ",G0C055 =  " & 0 'G0C055:特定健診区分負担額合計（７０歳以上）　金額（退）
                    WK_SQL &= ",G0C056 =  " & 0 'G0C056:特定健診区分負担額合計（７０歳以上）　金額（退割合有400円）
                    WK_SQL &= ",G0C057 =  " & 0 'G0C057:特定健診区分負担額合計（７０歳以上）　金額（外）
                    WK_SQL &= ",G0C058 =  " & 0 'G0C058:特定健診区分負担額合計（７０歳以上・退割合有）　金額（一内外）
                    WK_SQL &= ",G0C361 =  " & 0 'G0C361:特定健診区分負担額合計（情報連携結果）　費用額合計（外）
                    WK_SQL &= ",G0C362 =  " & 0 'G0C362:特定健診区分負担額合計（情報連携結果）　費用額合計（内）
                    WK_SQL &= ",G0C059 =  " & 0 'G0C059:特定健診区分負担額合計（人間ドック）　受診件数（県外）
                    WK_SQL &= ",G0C060 =  " & 0 'G0C060:特定健診区分負担額合計（人間ドック）　受診件数（1～20人）
                    WK_SQL &= ",G0C061 =  " & 0 'G0C061:特定健診区分負担額合計（人間ドック）　受診件数（21～50人）
                    WK_SQL &= ",G0C062 =  " & 0 'G0C062:特定健診区分負担額合計（人間ドック）　受診件数（51～100人）
                    WK_SQL &= ",G0C063 =  " & 0 'G0C063:特定健診区分負担額合計（人間ドック）　受診件数（101人～）
                    WK_SQL &= ",G0C363 =  " & 0 'G0C363:特定健診区分負担額合計（人間ドック）　費用額合計（県外）
                    WK_SQL &= ",G0C364 =  " & 0 'G0C364:特定健診区分負担額合計（人間ドック）　費用額合計（1～20人）
                    WK_SQL &= ",G0C365 =  " & 0 'G0C365:特定健診区分負担額合計（人間ドック）　費用額合計（21～50人）
                    WK_SQL &= ",G0C157 =  " & 0 'G0C157:特定健診区分負担額合計（人間ドック）　費用額合計（51～100人）
                    WK_SQL &= ",G0C158 =  " & 0 'G0C158:特定健診区分負担額合計（人間ドック）　費用額合計（101人～）
                    WK_SQL &= ",G0C159 =  " & 0 'G0C159:特定健診区分負担額合計（人間ドック）　費用額合計（病床10～中診療所）
                    WK_SQL &= ",G0C160 =  " & 0 'G0C160:特定健診区分負担額合計（人間ドック）　費用額合計（病床10～小診療所）
                    WK_SQL &= ",G0C161 =  " & 0 'G0C161:特定健診区分負担額合計（人間ドック）　費用額合計（病床9以下～発行診療所）
                    WK_SQL &= ",G0C162 =  " & 0 'G0C162:特定健診区分負担額合計（人間ドック）　費用額合計（退）
                    WK_SQL &= ",G0C163 =  " & 0 'G0C163:特定健診区分負担額合計（人間ドック）　費用額合計（外）
                    WK_SQL &= ",G0C366 =  " & 0 'G0C366:特定健診区分負担額合計（人間ドック）　委託料ID-1（県外）
                    WK_SQL &= ",G0C367 =  " & 0 'G0C367:特定健診区分負担額合計（人間ドック）　委託料ID-1（県内内）
                    WK_SQL &= ",G0C368 =  " & 0 'G0C368:特定健診区分負担額合計（人間ドック）　委託料ID-1（県内外）
                    WK_SQL &= ",G0C164 =  " & 0 'G0C164:特定健診区分負担額合計（人間ドック）　委託料ID-1（病床9以下～発行診療所）
                    WK_SQL &= ",G0C165 =  " & 0 'G0C165:特定健診区分負担額合計（人間ドック）　委託料ID-1（退）
                    WK_SQL &= ",G0C166 =  " & 0 'G0C166:特定健診区分負担額合計（人間ドック）　委託料ID-1（退割合有400円）
                    WK_SQL &= ",G0C167 =  " & 0 'G0C167:特定健診区分負担額合計（人間ドック）　委託料ID-1（外）
                    WK_SQL &= ",G0C168 =  " & 0 'G0C168:特定健診区分負担額合計（人間ドック）　委託料ID-1（一内外）
                    WK_SQL &= ",G0C169 =  " & 0 'G0C169:特定健診区分負担額合計（人間ドック）　委託料ID-1（予防対象者）
                    WK_SQL &= ",G0C170 =  " & 0 'G0C170:特定健診区分負担額合計（人間ドック）　委託料ID-1（74歳以下）
                    WK_SQL &= ",G0C369 =  " & 0 'G0C369:特定健診区分負担額合計（人間ドック）　委託料ID-1（75歳以上）
                    WK_SQL &= ",G0C370 =  " & 0 'G0C370:特定健診区分負担額合計（人間ドック）　委託料ID-1（75歳～前期高齢者）
                    WK_SQL &= ",G0C371 =  " & 0 'G0C371:特定健診区分負担額合計（人間ドック）　委託料ID-1（前期高齢者）
                    WK_SQL &= ",G0C171 =  " & 0 'G0C171:特定健診区分負担額合計（人間ドック）　委託料ID-1（65歳以上～前期高齢者）
                    WK_SQL &= ",G0C172 =  " & 0 'G0C172:特定健診区分負担額合計（人間ドック）　委託料ID-1（65歳以上）
                    WK_SQL &= ",G0C173 =  " & 0 'G0C173:特定健診区分負担額合計（人間ドック）　委託料ID-1（74歳以下・65歳以上以外）
                    WK_SQL &= ",G0C174 =  " & 0 'G0C174:特定健診区分負担額合計（人間ドック）　委託料ID-2（74歳以下）
                    WK_SQL &= ",G0C175 =  " & 0 'G0C175:特定健診区分負担額合計（人間ドック）　委託料ID-2（65歳以上）
                    WK_SQL &= ",G0C176 =  " & 0 'G0C176:特定健診区分負担額合計（人間ドック）　委託料ID-2（74歳以下・65歳以上以外）
                    WK_SQL &= ",G0C177 =  " & 0 'G0C177:特定健診                       -後期以外）
                    ' G0C069 adds three tb1 columns to G0C599 and G0C600 from GETUC05_AK. Example:
                    ' 4 + 1 + 2 + 0 + 3 gives 10.
                    WK_SQL &= ",G0C069 =  " & G0C105 + G0C066 + G0C068 + G0C599 + G0C600 'G0C069:特定健診区分負担額合計（人間ドック）　検体提出件数（後期％割）
                    ' G0C074 follows the same pattern with the next three tb1 columns plus G0C601
                    ' and G0C602. The two totals share no inputs.
                    WK_SQL &= ",G0C074 =  " & G0C106 + G0C071 + G0C073 + G0C601 + G0C602 'G0C074:特定健診区分負担額合計（人間ドック）　検体提出件数（後期内）
                    ' The keys come from the current reader row and are written the same way as
                    ' the select filter: TUKI quoted, TCD and HCD bare. NENDO and DIV are not in
                    ' the condition, so every row sharing the three keys gets the same values.
                    WK_SQL &= " where TUKI = '" & DR("tb1_TUKI") & "' and TCD = " & DR("tb1_TCD") & " and HCD = " & DR("tb1_HCD") & ";"
                    _database.ExecuteSql(WK_SQL)


                    ' The GETUC02_AK row is updated only after GETUC0_AK, but all of its inputs
                    ' were read beforehand.
                    WK_SQL = "UPDATE GETUC02_AK SET "
                    WK_SQL &= " G0C372 =  " & 0 'G0C372:予診票作成代（県外）
                    WK_SQL &= ",G0C373 =  " & 0 'G0C373:予診票作成代（1～20人）
                    WK_SQL &= ",G0C374 =  " & 0 'G0C374:予診票作成代（21～50人）
                    ' All seven inputs come from this table and stay as they are, so only G0C379
                    ' and the three cleared columns change. Example: 1 + 2 + 3 + 0 + 0 + 4 + 0
                    ' gives 10.
                    WK_SQL &= ",G0C379 =  " & G0C375 + G0C376 + G0C377 + G0C378 + G0C581 + G0C582 + G0C583 'G0C379:予診票作成代（退割合有400円）
                    WK_SQL &= ",G0C380 =  " & 0 'G0C380:委託料ID-2（予防対象者）
                    WK_SQL &= ",G0C381 =  " & 0 'G0C381:委託料ID-2（74歳以下）
                    WK_SQL &= ",G0C382 =  " & 0 'G0C382:委託料ID-2（75歳以上）
                    WK_SQL &= ",G0C383 =  " & 0 'G0C383:委託料ID-2（75歳～前期高齢者）
                    WK_SQL &= ",G0C384 =  " & 0 'G0C384:委託料ID-2（前期高齢者）
                    WK_SQL &= ",G0C385 =  " & 0 'G0C385:委託料ID-2（65歳以上～前期高齢者）
                    WK_SQL &= ",G0C386 =  " & 0 'G0C386:委託料ID-2（65歳以上）
                    WK_SQL &= ",G0C387 =  " & 0 'G0C387:委託料ID-2（74歳以下・65歳以上以外）
                    WK_SQL &= ",G0C388 =  " & 0 'G0C388:委託料ID-3（74歳以下）
                    WK_SQL &= ",G0C389 =  " & 0 'G0C389:委託料ID-3（65歳以上）
                    WK_SQL &= ",G0C390 =  " & 0 'G0C390:委託料ID-3（74歳以下・65歳以上以外）
                    ' Sums G0C391 to G0C394 and G0C584 to G0C586. None of them is among the
                    ' columns this statement clears.
                    WK_SQL &= ",G0C395 =  " & G0C391 + G0C392 + G0C393 + G0C394 + G0C584 + G0C585 + G0C586 'G0C395:費用額合計（後期計）
                    WK_SQL &= " where TUKI = '" & DR("tb1_TUKI") & "' and TCD = " & DR("tb1_TCD") & " and HCD = " & DR("tb1_HCD") & ";"
                    _database.ExecuteSql(WK_SQL)


                    WK_SQL = "UPDATE GETUC03_AK SET "
                    WK_SQL &= " G0C396 =  " & 0 'G0C396:特定健診区分負担額合計（特定保健指導）　終了件数（初回面接）
                    WK_SQL &= ",G0C397 =  " & 0 'G0C397:特定健診区分負担額合計（特定保健指導）　終了件数（3か月以上経過後）
                    WK_SQL &= ",G0C398 =  " & 0 'G0C398:特定健診区分負担額合計（特定保健指導）　終了件数（無）
                    ' Sums G0C399 to G0C402 and G0C587 to G0C589. G0C403 is not one of its own
                    ' inputs, so a second run gives the same value. Example: 5 + 0 + 2 + 1 + 0 + 0
                    ' + 2 gives 10.
                    WK_SQL &= ",G0C403 =  " & G0C399 + G0C400 + G0C401 + G0C402 + G0C587 + G0C588 + G0C589 'G0C403:特定健診区分負担額合計（特定保健指導）　該当者数（その他の指導・9月）
                    WK_SQL &= ",G0C404 =  " & 0 'G0C404:特定健診区分負担額合計（特定保健指導）　該当者数（その他の指導・3月）
                    WK_SQL &= ",G0C405 =  " & 0 'G0C405:特定健診区分負担額合計（特定保健指導）　該当者数（情報提供）
                    WK_SQL &= ",G0C406 =  " & 0 'G0C406:特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（その他の指導計　　 　　　　　60歳～64歳）
                    WK_SQL &= ",G0C407 =  " & 0 'G0C407:特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成含む　　　　　 　70歳以上　 　　外）
                    WK_SQL &= ",G0C408 =  " & 0 'G0C408:特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成　　　　　　　　  後期外）
                    WK_SQL &= ",G0C409 =  " & 0 'G0C409:特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成　　　　　　　　  後期内）
                    WK_SQL &= ",G0C410 =  " & 0 'G0C410:特定健診区分負担額合計（特定保健指導）　　　　　　　　　　　　　　　　　　　　（20％助成　　　　　　　　  後期計）
                    WK_SQL &= ",G0C411 =  " & 0 'G0C411:特定健診区分負担額合計（特定保健指導）　該当者数（計）
                    WK_SQL &= ",G0C412 =  " & 0 'G0C412:特定健診区分負担額合計（特定保健指導）　費用額（外）
                    WK_SQL &= ",G0C413 =  " & 0 'G0C413:特定健診区分負担額合計（特定保健指導）　費用額（内）
                    WK_SQL &= ",G0C414 =  " & 0 'G0C414:特定健診区分負担額合計（特定保健指導）　費用額（計）
                    ' Sums G0C415 to G0C418 and G0C590 to G0C592. G0C411 to G0C414 are cleared in
                    ' the same statement, but they are not inputs to this sum.
                    WK_SQL &= ",G0C419 =  " & G0C415 + G0C416 + G0C417 + G0C418 + G0C590 + G0C591 + G0C592 'G0C419:特定健診区分負担額合計（特定保健指導）　していない人
                    WK_SQL &= " where TUKI = '" & DR("tb1_TUKI") & "' and TCD = " & DR("tb1_TCD") & " and HCD = " & DR("tb1_HCD") & ";"
                    _database.ExecuteSql(WK_SQL)

                    WK_SQL = "UPDATE GETUC04_AK SET "
                    ' G0C425 receives the sum, while G0C426 to G0C431 in the same row are cleared.
                    ' Example: 2 + 2 + 1 + 0 + 3 + 1 + 1 gives 10.
                    WK_SQL &= " G0C425 =  " & G0C420 + G0C421 + G0C422 + G0C423 + G0C424 + G0C593 + G0C594 'G0C425:特定健診区分負担額合計（情報連携結果作成件数）件数（県外外）
                    WK_SQL &= ",G0C426 =  " & 0 'G0C426:特定健診区分負担額合計（情報連携結果作成件数）件数（県外内）
                    WK_SQL &= ",G0C427 =  " & 0 'G0C427:特定健診区分負担額合計（情報連携結果作成件数）件数（県内外）
                    WK_SQL &= ",G0C428 =  " & 0 'G0C428:特定健診区分負担額合計（情報連携結果作成件数）件数（一般外内訳―公告外特定健診対象者）
                    WK_SQL &= ",G0C429 =  " & 0 'G0C429:特定健診区分負担額合計（情報連携結果作成件数）件数（病床10～中診療所）
                    WK_SQL &= ",G0C430 =  " & 0 'G0C430:特定健診区分負担額合計（情報連携結果作成件数）件数（病床10～小診療所）
                    WK_SQL &= ",G0C431 =  " & 0 'G0C431:特定健診区分負担額合計（情報連携結果作成件数）件数（病床9以下～発行診療所）
                    ' Sums G0C432 to G0C436 and G0C595 to G0C596. None of them is cleared here.
                    WK_SQL &= ",G0C437 =  " & G0C432 + G0C433 + G0C434 + G0C435 + G0C436 + G0C595 + G0C596 'G0C437:特定健診区分負担額合計（情報連携結果作成件数）1人当たり単価
                    WK_SQL &= " where TUKI = '" & DR("tb1_TUKI") & "' and TCD = " & DR("tb1_TCD") & " and HCD = " & DR("tb1_HCD") & ";"
                    _database.ExecuteSql(WK_SQL)

                    WK_SQL = "UPDATE GETUC05_AK SET "
                    ' This UPDATE runs last, but the GETUC0_AK totals above already took their
                    ' GETUC05_AK inputs from the reader. They use neither G0C572 nor G0C580, so
                    ' moving this statement earlier would not change them.
                    WK_SQL &= " G0C572 =  " & G0C565 + G0C566 + G0C567 + G0C568 + G0C569 + G0C570 + G0C571 'G0C572:費用額（複数現場　他）　金額
                    ' Sums G0C573 to G0C579. Both totals in this statement draw on disjoint groups
                    ' of columns, so their order in the SET list does not matter.
                    WK_SQL &= ",G0C580 =  " & G0C573 + G0C574 + G0C575 + G0C576 + G0C577 + G0C578 + G0C579 'G0C580:費用額（継続遠隔診療　栄養指達導料）　点数
                    WK_SQL &= " where TUKI = '" & DR("tb1_TUKI") & "' and TCD = " & DR("tb1_TCD") & " and HCD = " & DR("tb1_HCD") & ";"
                    _database.ExecuteSql(WK_SQL)
                End While
            End If
            ' Reached only after every reader row has been written. Callers only ever see True,
            ' because every failure leaves through the Catch as an exception.
            result = True
        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' InnerException. No transaction is opened in this method, so UPDATEs already issued
            ' for earlier tables or rows are not undone here.
            Throw New Exception("GC0更42_AK " & ex.Message, ex)
        Finally
            ' Disposing here closes the reader on success and on failure, including when the
            ' wrapped exception above is thrown.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

        Return result

    End Function

End Class
