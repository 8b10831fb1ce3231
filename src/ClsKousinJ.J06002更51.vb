' Recalculates a set of total columns on JISY07001 rows for the current fiscal year and
' prefecture. J06002更51 selects the matching rows and, for each one, gets three figures from
' JISY0812A through Refer2, keyed by that row's NENDO, TCD and HCD. It also adds up nine-column
' groups read from the same row. The results are written back with one UPDATE per row, located by
' PKSEQ. Reads go through _database.ExecuteSql2 and writes through _database.ExecuteSql; any
' failure is rethrown with the method name prefixed, so a normal return always yields True.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the insurer scope. With 0, only rows whose HCD equals InsurerNumber are taken.
    ''' With 1, every insurer whose 保険者マスタ row has SEL = 1 is taken. Any other value matches no
    ''' rows, and the method still returns True without updating anything.
    ''' </summary>
    Public Function J06002更51(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing           'DataReader
        Dim rtn As Boolean = False
        Dim strKousin As String                         'J06002更51
        Dim sql As String
        ' Every selected column is aliased with a tb1_ prefix, and the loop reads fields only by
        ' those aliases, so an alias changed here must also be changed in the matching dr(...)
        ' call below.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        '2.キー項目-------------------------------------------
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        '3.帳票用項目-----------------------------------------
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & ",tb1.J0022 as tb1_J0022"
        sql = sql & ",tb1.J1212 as tb1_J1212"
        sql = sql & ",tb1.J1217 as tb1_J1217"
        sql = sql & ",tb1.J1218 as tb1_J1218"
        sql = sql & ",tb1.J2021 as tb1_J2021"
        sql = sql & ",tb1.J2031 as tb1_J2031"
        '5.工事用 (6-49.千円とする)
        sql = sql & ",tb1.J200101 as tb1_J200101" '死加入一般
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200201 as tb1_J200201" '死加入_入院_有都
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200301 as tb1_J200301" '死加入_入院_その他
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200401 as tb1_J200401" '死加入_入院外_有都
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J204001 as tb1_J204001" '死加入_入院外_その他
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204101 as tb1_J204101"  '死加入_歯科
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204201 as tb1_J204201"  '死加入_訪問看護_一般
        sql = sql & ",tb1.J204202 as tb1_J204202"
        sql = sql & ",tb1.J204203 as tb1_J204203"
        sql = sql & ",tb1.J204204 as tb1_J204204"
        sql = sql & ",tb1.J204205 as tb1_J204205"
        sql = sql & ",tb1.J204206 as tb1_J204206"
        sql = sql & ",tb1.J204207 as tb1_J204207"
        sql = sql & ",tb1.J204208 as tb1_J204208"
        sql = sql & ",tb1.J204209 as tb1_J204209"
        sql = sql & ",tb1.J204701 as tb1_J204701"  '死加入_訪問看護_医科
        sql = sql & ",tb1.J204702 as tb1_J204702"
        sql = sql & ",tb1.J204703 as tb1_J204703"
        sql = sql & ",tb1.J204704 as tb1_J204704"
        sql = sql & ",tb1.J204705 as tb1_J204705"
        sql = sql & ",tb1.J204706 as tb1_J204706"
        sql = sql & ",tb1.J204707 as tb1_J204707"
        sql = sql & ",tb1.J204708 as tb1_J204708"
        sql = sql & ",tb1.J204709 as tb1_J204709"
        sql = sql & ",tb1.J204801 as tb1_J204801"  '死加入_訪問看護_歯科
        sql = sql & ",tb1.J204802 as tb1_J204802"
        sql = sql & ",tb1.J204803 as tb1_J204803"
        sql = sql & ",tb1.J204804 as tb1_J204804"
        sql = sql & ",tb1.J204805 as tb1_J204805"
        sql = sql & ",tb1.J204806 as tb1_J204806"
        sql = sql & ",tb1.J204807 as tb1_J204807"
        sql = sql & ",tb1.J204808 as tb1_J204808"
        sql = sql & ",tb1.J204809 as tb1_J204809"
        sql = sql & ",tb1.J204401 as tb1_J204401"  '死加入_２号_一般
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204501 as tb1_J204501"  '死加入_２号_訪問
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"
        sql = sql & ",tb1.J2201 as tb1_J2201"     '新加入（外来＋入院）　一般
        sql = sql & ",tb1.J2202 as tb1_J2202"     '新加入（　　　　）　有都
        sql = sql & ",tb1.J2207 as tb1_J2207"     '新加入（外来＋入院）　計
        sql = sql & ",tb1.J2208 as tb1_J2208"     '　　　　　（　　　）　計
        sql = sql & ",tb1.J2205 as tb1_J2205"     '新加入合計（外来＋入院）　小計（Ⅰ）＝一般＋計
        sql = sql & ",tb1.J2211 as tb1_J2211"    '８．当月合計（入院外）　一般 2018/03/05
        sql = sql & ",tb1.J2212 as tb1_J2212"    '８．当月合計（入院外）　有都 2018/03/05
        sql = sql & ",tb1.J2217 as tb1_J2217"    '８．当月合計（入院外）　医科計 2018/03/05
        sql = sql & ",tb1.J2218 as tb1_J2218"    '８．当月合計（入院）　一般 2018/03/05
        sql = sql & ",tb1.J2215 as tb1_J2215"    '８．当月合計（入院）　医科計 2018/03/05
        sql = sql & ",tb1.J2221 as tb1_J2221"    '８．出産費貸付（入院）　一般 2018/03/05
        sql = sql & " from JISY07001 as tb1"
        sql = sql & "  where "

        '２ 取り出し条件---------------------------------------------
        sql = sql & "tb1.NENDO =  " & "'" & FiscalYear & "' " & " and "
        ' NENDO is compared as a quoted string built from FiscalYear, while TCD is appended
        ' unquoted from PrefectureNumber. The Refer2 conditions below follow the same quoting.
        sql = sql & " tb1.TCD =  " & Me.PrefectureNumber.ToString & " " & " and "
        ' gikbn1 is pasted into the SQL as a literal, so "0 = 0" or "1 = 1" switches one branch of
        ' the OR on and the other off; the database, not VB code, chooses the branch.
        sql = sql & " ((tb1.HCD =  " & Me.InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)" & " or ("
        ' The scalar subquery looks up SEL for the row's own TCD and HCD. If 保険者マスタ has no such
        ' row, it yields NULL, the "= 1" test is not true, and the row is left out.
        sql = sql & " (select SEL from 保険者マスタ where  TCD = tb1.TCD" & " " & " and " & " HCD = tb1.HCD)" & " " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1))"
        sql = sql & " " & " and "
        ' 001 and 299 are unquoted numeric literals, so the range is 1 through 299 compared as
        ' numbers, applied on top of either insurer branch.
        sql = sql & " tb1.HCD between 001 and 299" & " " & " and "
        ' 01 is also unquoted, so DIV is compared against the number 1.
        sql = sql & " tb1.DIV = " & "01" & " "
        Try
            ' When the query returns no rows, HasRows is False, the loop is skipped and rtn still
            ' becomes True with nothing updated.
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                Do While dr.Read
                    Dim XXX1 As Date = CDate(dr("tb1_NENDO"))

                    '2021/07/27 特定健診
                    Dim jc27tokgk As Decimal = Refer2("JISY0812A", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' This second lookup sums five column differences; it feeds J2031 and, like
                    ' jc27tokgk, is added into both J2211 and J2215.
                    Dim jc27tokzz As Decimal = Refer2("JISY0812A", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim 当月合計＿入院外＿一般 As String = dr("tb1_J200101")
                    Dim 当月合計＿入院外＿有都 As String = dr("tb1_J200102")
                    Dim 当月合計＿入院外＿その他 As String = dr("tb1_J200103")
                    Dim 当月合計＿入院外＿歯科 As String = dr("tb1_J200104")
                    Dim 当月合計＿入院外＿訪看＿有都 As String = dr("tb1_J200105")
                    Dim 当月合計＿入院外＿訪看＿その他 As String = dr("tb1_J200106")
                    Dim 当月合計＿入院＿一般 As String = dr("tb1_J200107")
                    Dim 当月合計＿入院＿有都 As String = dr("tb1_J200108")
                    Dim 当月合計＿入院＿その他 As String = dr("tb1_J200109")

                    ' From here each Decimal is filled from a reader field by implicit conversion,
                    ' and a NULL field raises an exception that ends the loop at this row. By
                    ' column, 月末過合計 reads J2041xx, 新規加入 J2042xx, 新規喪失 J2047xx, 被用者本人 J2048xx,
                    ' 同上被扶養者 J2044xx and 二号被保険者 J2045xx, each with suffixes 01 to 09.
                    Dim 月末過合計＿入外＿一般 As Decimal = dr("tb1_J204101")
                    Dim 月末過合計＿入外＿有都 As Decimal = dr("tb1_J204102")
                    Dim 月末過合計＿入外＿その他 As Decimal = dr("tb1_J204103")
                    Dim 月末過合計＿入外＿歯科 As Decimal = dr("tb1_J204104")
                    Dim 月末過合計＿入外＿訪看＿有都 As Decimal = dr("tb1_J204105")
                    Dim 月末過合計＿入外＿訪看＿その他 As Decimal = dr("tb1_J204106")
                    Dim 月末過合計＿入＿一般 As Decimal = dr("tb1_J204107")
                    Dim 月末過合計＿入＿有都 As Decimal = dr("tb1_J204108")
                    Dim 月末過合計＿入＿その他 As Decimal = dr("tb1_J204109")

                    Dim 新規加入＿入外＿一般 As Decimal = dr("tb1_J204201")
                    Dim 新規加入＿入外＿有都 As Decimal = dr("tb1_J204202")
                    Dim 新規加入＿入外＿その他 As Decimal = dr("tb1_J204203")
                    Dim 新規加入＿入外＿歯科 As Decimal = dr("tb1_J204204")
                    Dim 新規加入＿入外＿訪看＿有都 As Decimal = dr("tb1_J204205")
                    Dim 新規加入＿入外＿訪看＿その他 As Decimal = dr("tb1_J204206")
                    Dim 新規加入＿入＿一般 As Decimal = dr("tb1_J204207")
                    Dim 新規加入＿入＿有都 As Decimal = dr("tb1_J204208")
                    Dim 新規加入＿入＿その他 As Decimal = dr("tb1_J204209")

                    Dim 新規喪失＿外＿入＿一般 As Decimal = dr("tb1_J204701")
                    Dim 新規喪失＿外＿入＿有都 As Decimal = dr("tb1_J204702")
                    Dim 新規喪失＿外＿入＿その他 As Decimal = dr("tb1_J204703")
                    Dim 新規喪失＿外＿入＿歯科 As Decimal = dr("tb1_J204704")
                    Dim 新規喪失＿外＿入＿訪看＿有都 As Decimal = dr("tb1_J204705")
                    Dim 新規喪失＿外＿入＿訪看＿その他 As Decimal = dr("tb1_J204706")
                    Dim 新規喪失＿入＿一般 As Decimal = dr("tb1_J204707")
                    Dim 新規喪失＿入＿有都 As Decimal = dr("tb1_J204708")
                    Dim 新規喪失＿入＿その他 As Decimal = dr("tb1_J204709")

                    Dim 被用者本人＿入外＿一般 As Decimal = dr("tb1_J204801")
                    Dim 被用者本人＿入外＿有都 As Decimal = dr("tb1_J204802")
                    Dim 被用者本人＿入外＿その他 As Decimal = dr("tb1_J204803")
                    Dim 被用者本人＿入外＿歯科 As Decimal = dr("tb1_J204804")
                    Dim 被用者本人＿入外＿訪看＿有都 As Decimal = dr("tb1_J204805")
                    Dim 被用者本人＿入外＿訪看＿その他 As Decimal = dr("tb1_J204806")
                    Dim 被用者本人＿入＿一般 As Decimal = dr("tb1_J204807")
                    Dim 被用者本人＿入＿有都 As Decimal = dr("tb1_J204808")
                    Dim 被用者本人＿入＿その他 As Decimal = dr("tb1_J204809")

                    Dim 同上被扶養者＿入外＿一般 As Decimal = dr("tb1_J204401")
                    Dim 同上被扶養者＿入外＿有都 As Decimal = dr("tb1_J204402")
                    Dim 同上被扶養者＿入外＿その他 As Decimal = dr("tb1_J204403")
                    Dim 同上被扶養者＿入外＿歯科 As Decimal = dr("tb1_J204404")
                    Dim 同上被扶養者＿入外＿訪看＿有都 As Decimal = dr("tb1_J204405")
                    Dim 同上被扶養者＿入外＿訪看＿その他 As Decimal = dr("tb1_J204406")
                    Dim 同上被扶養者＿入＿一般 As Decimal = dr("tb1_J204407")
                    Dim 同上被扶養者＿入＿有都 As Decimal = dr("tb1_J204408")
                    Dim 同上被扶養者＿入＿その他 As Decimal = dr("tb1_J204409")

                    Dim 二号被保険者＿入外＿一般 As Decimal = dr("tb1_J204501")
                    Dim 二号被保険者＿入外＿有都 As Decimal = dr("tb1_J204502")
                    Dim 二号被保険者＿入外＿その他 As Decimal = dr("tb1_J204503")
                    Dim 二号被保険者＿入外＿歯科 As Decimal = dr("tb1_J204504")
                    Dim 二号被保険者＿入外＿訪看＿有都 As Decimal = dr("tb1_J204505")
                    Dim 二号被保険者＿入外＿訪看＿その他 As Decimal = dr("tb1_J204506")
                    Dim 二号被保険者＿入＿一般 As Decimal = dr("tb1_J204507")
                    Dim 二号被保険者＿入＿有都 As Decimal = dr("tb1_J204508")
                    Dim 二号被保険者＿入＿その他 As Decimal = dr("tb1_J204509")

                    ' This is the sum of the nine J2041xx values; for example, values 1 through 9
                    ' give 45.
                    Dim 月末過合計＿小計 As Decimal = 月末過合計＿入外＿一般 + 月末過合計＿入外＿有都 + 月末過合計＿入外＿その他 + 月末過合計＿入外＿歯科 + 月末過合計＿入外＿訪看＿有都 + 月末過合計＿入外＿訪看＿その他 + 月末過合計＿入＿一般 + 月末過合計＿入＿有都 + 月末過合計＿入＿その他
                    ' This is the sum of the nine J2045xx values, used for J2215 together with the
                    ' two Refer2 figures.
                    Dim 二号被保険者＿小計 As Decimal = 二号被保険者＿入外＿一般 + 二号被保険者＿入外＿有都 + 二号被保険者＿入外＿その他 + 二号被保険者＿入外＿歯科 + 二号被保険者＿入外＿訪看＿有都 + 二号被保険者＿入外＿訪看＿その他 + 二号被保険者＿入＿一般 + 二号被保険者＿入＿有都 + 二号被保険者＿入＿その他

                    ' A fresh UPDATE is built for every row read, and each number is concatenated
                    ' into the statement as text rather than passed as a parameter.
                    strKousin = "UPDATE JISY07001 SET "
                    strKousin = strKousin & " J2021 =  " & jc27tokgk      '特定健診
                    strKousin = strKousin & ",J2031 =  " & jc27tokzz      '特定健診
                    ' J2201 receives the same nine-field J2041xx total as 月末過合計＿小計.
                    strKousin = strKousin & ",J2201 =  " & (月末過合計＿入外＿一般 + 月末過合計＿入外＿有都 + 月末過合計＿入外＿その他 + 月末過合計＿入外＿歯科 + 月末過合計＿入外＿訪看＿有都 + 月末過合計＿入外＿訪看＿その他 + 月末過合計＿入＿一般 + 月末過合計＿入＿有都 + 月末過合計＿入＿その他)
                    ' J2202 receives the total of the nine J2042xx fields.
                    strKousin = strKousin & ",J2202 =  " & (新規加入＿入外＿一般 + 新規加入＿入外＿有都 + 新規加入＿入外＿その他 + 新規加入＿入外＿歯科 + 新規加入＿入外＿訪看＿有都 + 新規加入＿入外＿訪看＿その他 + 新規加入＿入＿一般 + 新規加入＿入＿有都 + 新規加入＿入＿その他)
                    ' J2207 receives the total of the nine J2047xx fields.
                    strKousin = strKousin & ",J2207 =  " & (新規喪失＿外＿入＿一般 + 新規喪失＿外＿入＿有都 + 新規喪失＿外＿入＿その他 + 新規喪失＿外＿入＿歯科 + 新規喪失＿外＿入＿訪看＿有都 + 新規喪失＿外＿入＿訪看＿その他 + 新規喪失＿入＿一般 + 新規喪失＿入＿有都 + 新規喪失＿入＿その他)
                    ' J2208 receives the total of the nine J2048xx fields.
                    strKousin = strKousin & ",J2208 =  " & (被用者本人＿入外＿一般 + 被用者本人＿入外＿有都 + 被用者本人＿入外＿その他 + 被用者本人＿入外＿歯科 + 被用者本人＿入外＿訪看＿有都 + 被用者本人＿入外＿訪看＿その他 + 被用者本人＿入＿一般 + 被用者本人＿入＿有都 + 被用者本人＿入＿その他)
                    ' J2205 receives the nine-field J2045xx total, the same value as 二号被保険者＿小計.
                    strKousin = strKousin & ",J2205 =  " & (二号被保険者＿入外＿一般 + 二号被保険者＿入外＿有都 + 二号被保険者＿入外＿その他 + 二号被保険者＿入外＿歯科 + 二号被保険者＿入外＿訪看＿有都 + 二号被保険者＿入外＿訪看＿その他 + 二号被保険者＿入＿一般 + 二号被保険者＿入＿有都 + 二号被保険者＿入＿その他)
                    ' The J2041xx subtotal is added to both Refer2 figures; with a subtotal of 45,
                    ' jc27tokgk of 10 and jc27tokzz of 5, J2211 becomes 60.
                    strKousin = strKousin & ",J2211 =  " & (jc27tokgk + jc27tokzz + 月末過合計＿小計)
                    ' This total works the same way with the J2045xx subtotal; with a subtotal of
                    ' 20 and the same 10 and 5, J2215 becomes 35.
                    strKousin = strKousin & ",J2215 =  " & (jc27tokgk + jc27tokzz + 二号被保険者＿小計)

                    ' A third Refer2 lookup, J0063+J0123 on the same key, is evaluated inline and
                    ' written straight into J2221.
                    strKousin = strKousin & ",J2221 =  " & Refer2("JISY0812A", "J0063+J0123", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' PKSEQ comes from the row just read, so each statement updates only the row
                    ' its figures were computed from.
                    strKousin += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The update runs at once for each row while the reader is still open; if it
                    ' fails, the remaining rows are not processed.
                    _database.ExecuteSql(strKousin)
                Loop
            End If
            ' This is reached only after every row has been updated, which is why the method never
            ' returns False.
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name so the caller can tell which update failed.
            Throw New Exception("J06002更51 " & ex.Message, ex)
        Finally
            ' The null check covers a failure inside ExecuteSql2 before dr is assigned; otherwise
            ' the reader is disposed on both the success and the failure paths.
            If dr IsNot Nothing Then
                dr.Dispose()               'JISY06002Tのデータリーダを閉じる
            End If
        End Try
        Return rtn
    End Function
End Class
