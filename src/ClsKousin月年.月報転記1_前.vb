' Fills one monthly report's rows in GETUC0_AK from figures held under other categories. A SELECT
' picks the GETUC0_AK rows for the class's YearMonth, PrefectureCode and InsurerNumber. For each
' row it builds one UPDATE: most columns take the text that Refer2 returns for a category name, an
' item code and a condition built from that row's keys with DIV = 0, and five columns are reset to
' 0. Each statement runs through _database.ExecuteSql while the reader is still open. Any failure
' is rethrown with the method name in front, and the reader is disposed either way.
Imports System.Data.Odbc
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' 月報転記1_前
    ''' </summary>
    Public Function 月報転記1_前() As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim reader As OdbcDataReader = Nothing
        ' Stays False only when an exception escapes, and that exception is rethrown, so a normal
        ' return always carries True.
        Dim Retbool As Boolean = False
        ' The select list is built one column at a time; each column is aliased with a tb1_
        ' prefix, and the loop reads row values by those aliases (tb1_TUKI, tb1_TCD, tb1_HCD).
        Dim sSQLCMD As String = "select "
        sSQLCMD += " tb1.NENDO as tb1_NENDO"               '年度
        sSQLCMD += ",tb1.TUKI as tb1_TUKI"                 '月
        sSQLCMD += ",tb1.TCD as tb1_TCD"                   '都道府県
        sSQLCMD += ",tb1.HCD as tb1_HCD"                   '保険者
        sSQLCMD += ",tb1.DIV as tb1_DIV"                   '区分
        sSQLCMD += ",tb1.CHKKEY as tb1_CHKKEY"             '登録日時
        sSQLCMD += ",tb1.G0C001 as tb1_G0C001"             '療養給付費(医科院外)
        sSQLCMD += ",tb1.G0C002 as tb1_G0C002"             '療養給付費(歯科)
        sSQLCMD += ",tb1.G0C003 as tb1_G0C003"             '療養給付費(調剤)
        sSQLCMD += ",tb1.G0C004 as tb1_G0C004"             '療養給付費(その他)
        sSQLCMD += ",tb1.G0C006 as tb1_G0C006"             '療養費・立替払
        sSQLCMD += ",tb1.G0C181 as tb1_G0C181"             '入院:総日数
        sSQLCMD += ",tb1.G0C182 as tb1_G0C182"             '入院:食事療養日数
        sSQLCMD += ",tb1.G0C183 as tb1_G0C183"             '入院:生活療養日数
        sSQLCMD += ",tb1.G0C184 as tb1_G0C184"             '入院:一般・低所得/特定
        sSQLCMD += ",tb1.G0C186 as tb1_G0C186"             '入院:外泊
        sSQLCMD += ",tb1.G0C094 as tb1_G0C094"             '食事療養（特別食費を含む）
        sSQLCMD += ",tb1.G0C095 as tb1_G0C095"             '生活療養（療養病床を有する医療機関）
        sSQLCMD += ",tb1.G0C096 as tb1_G0C096"             '生活療養（療養病床以外を有する医療機関）
        sSQLCMD += ",tb1.G0C098 as tb1_G0C098"             '特別療養費（入院時生活療養に係る場合）
        sSQLCMD += ",tb1.G0C007 as tb1_G0C007"             '秋田療養費：療養費
        sSQLCMD += ",tb1.G0C008 as tb1_G0C008"             '秋田療養費：一部負担金
        sSQLCMD += ",tb1.G0C009 as tb1_G0C009"             '秋田療養費：合計
        sSQLCMD += ",tb1.G0C010 as tb1_G0C010"             '秋田療養費：食事療養費
        sSQLCMD += ",tb1.G0C012 as tb1_G0C012"             '療養費・立替払（治療用装具）（件数）
        sSQLCMD += ",tb1.G0C013 as tb1_G0C013"             '療養費・立替払（治療用装具）（費用額）
        sSQLCMD += ",tb1.G0C014 as tb1_G0C014"             '療養費・立替払（治療用装具）（内食事療養費）
        sSQLCMD += ",tb1.G0C015 as tb1_G0C015"             '療養費・立替払（治療用装具）（内生活療養費）
        sSQLCMD += ",tb1.G0C016 as tb1_G0C016"             '（調剤）件数
        sSQLCMD += ",tb1.G0C018 as tb1_G0C018"             '療養費・立替払（治療用装具）（支給額）
        sSQLCMD += ",tb1.G0C099 as tb1_G0C099"
        sSQLCMD += ",tb1.G0C100 as tb1_G0C100"
        sSQLCMD += ",tb1.G0C101 as tb1_G0C101"
        sSQLCMD += ",tb1.G0C102 as tb1_G0C102"
        sSQLCMD += ",tb1.G0C104 as tb1_G0C104"
        sSQLCMD += ",tb1.G0C075 as tb1_G0C075"             '入院（一般・低所得入院）－鍼灸
        sSQLCMD += ",tb1.G0C076 as tb1_G0C076"             '入院（一般入院）－鍼灸
        sSQLCMD += ",tb1.G0C077 as tb1_G0C077"             '入院（精神入院）－鍼灸
        sSQLCMD += ",tb1.G0C078 as tb1_G0C078"             '外来（一般）－鍼灸
        sSQLCMD += ",tb1.G0C079 as tb1_G0C079"             '外来（診療所）－鍼灸
        sSQLCMD += ",tb1.G0C080 as tb1_G0C080"             '外来（精神）－鍼灸
        sSQLCMD += ",tb1.G0C081 as tb1_G0C081"             '入院（一般・低所得入院）－あんま・マッサージ
        sSQLCMD += ",tb1.G0C082 as tb1_G0C082"             '入院（一般入院）－あんま・マッサージ
        sSQLCMD += ",tb1.G0C083 as tb1_G0C083"             '入院（精神入院）－あんま・マッサージ
        sSQLCMD += ",tb1.G0C087 as tb1_G0C087"             '外来（一般）－あんま・マッサージ
        sSQLCMD += ",tb1.G0C088 as tb1_G0C088"             '外来（診療所）－あんま・マッサージ
        sSQLCMD += ",tb1.G0C089 as tb1_G0C089"             '外来（精神）－あんま・マッサージ
        sSQLCMD += ",tb1.G0C107 as tb1_G0C107"             '【再掲給付費】④保険適用と同様の給付
        sSQLCMD += ",tb1.G0C108 as tb1_G0C108"             '【再掲給付費】　入院（一般・低所得入院）
        sSQLCMD += ",tb1.G0C109 as tb1_G0C109"             '「うち、一般・低所得入院」のうち、高額療養費
        sSQLCMD += ",tb1.G0C110 as tb1_G0C110"             '　入院（療養病床有）
        sSQLCMD += ",tb1.G0C111 as tb1_G0C111"             '　入院外（診療所）
        sSQLCMD += ",tb1.G0C112 as tb1_G0C112"             '　入院外（診療所以外）
        ' These five columns are selected like the others, but the update further down sets them
        ' to a fixed 0 instead of filling them through Refer2.
        sSQLCMD += ",tb1.G0C144 as tb1_G0C144"          '-療養給付費(医科院外)
        sSQLCMD += ",tb1.G0C145 as tb1_G0C145"           '-療養給付費(歯科)
        sSQLCMD += ",tb1.G0C146 as tb1_G0C146"           '-療養給付費(調剤)
        sSQLCMD += ",tb1.G0C147 as tb1_G0C147"           '-（調剤）件数
        sSQLCMD += ",tb1.G0C150 as tb1_G0C150"           '総件数（本体＋調剤）

        ' The report table is read and written in the same method: this SELECT finds the rows, and
        ' each UPDATE below targets GETUC0_AK again.
        sSQLCMD += " from GETUC0_AK as tb1"
        ' TUKI is compared as a quoted string, while TCD and HCD below are inserted unquoted as
        ' numbers; the filter does not include DIV, so rows of every DIV for this key come back.
        sSQLCMD += " where tb1.TUKI = " & "'" & YearMonth & "'" & " and "
        ' Example: with PrefectureCode 5 and InsurerNumber 12, the text ends in "tb1.TCD = 5 and
        ' tb1.HCD = 12;".
        sSQLCMD += "tb1.TCD = " & PrefectureCode.ToString & " and "
        sSQLCMD += "tb1.HCD = " & InsurerNumber.ToString & ";"
        Try
            'ＳＱＬ実行
            reader = _database.ExecuteSql2(sSQLCMD)
            ' With no matching rows nothing is updated, yet the method still reaches the success
            ' path and returns True.
            If reader.HasRows Then
                Dim sSQLUPDATE As String
                ' Read advances to the next row and returns False once rows run out, which ends
                ' the loop; the first call moves onto the first row.
                Do Until reader.Read = False
                    '更新SQL文の作成
                    sSQLUPDATE = "UPDATE GETUC0_AK SET "
                    ' Each assignment places Refer2's return value straight after the equals sign,
                    ' so that text must already form a valid SQL value. The third argument is the
                    ' row's key plus DIV = 0: for TUKI 'M', TCD 5 and HCD 12 it reads "TUKI = 'M'
                    ' And TCD = 5 And HCD = 12 And DIV = 0".
                    sSQLUPDATE += " G0C001 =  " & Refer2("保険給付", "T281", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C002 =  " & Refer2("保険給付", "T283", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C003 =  " & Refer2("保険給付", "T284", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C004 =  " & Refer2("保険給付", "T285", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C006 =  " & Refer2("保険給付", "T286", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    ' Item code T261 feeds G0C181 here and is read again for G0C107 below;
                    ' likewise T263 feeds both G0C182 and G0C109, so each pair receives the same
                    ' looked-up value.
                    sSQLUPDATE += ",G0C181 =  " & Refer2("保険給付", "T261", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C182 =  " & Refer2("保険給付", "T263", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C183 =  " & Refer2("保険給付", "T264", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C184 =  " & Refer2("保険給付", "T265", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C186 =  " & Refer2("保険給付", "T266", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    ' From here the category changes to 食事差額 for four columns; only the category
                    ' name and item code differ between lines, and the key condition is built the
                    ' same way as above.
                    sSQLUPDATE += ",G0C094 =  " & Refer2("食事差額", "T111", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C095 =  " & Refer2("食事差額", "T114", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C096 =  " & Refer2("食事差額", "T115", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C098 =  " & Refer2("食事差額", "T116", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    ' This block reads the 秋田療養費 category with RK item codes into ten columns,
                    ' from G0C007 through G0C018.
                    sSQLUPDATE += ",G0C007 =  " & Refer2("秋田療養費", "RK211", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C008 =  " & Refer2("秋田療養費", "RK212", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C009 =  " & Refer2("秋田療養費", "RK213", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C010 =  " & Refer2("秋田療養費", "RK214", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C012 =  " & Refer2("秋田療養費", "RK215", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C013 =  " & Refer2("秋田療養費", "RK261", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C014 =  " & Refer2("秋田療養費", "RK262", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C015 =  " & Refer2("秋田療養費", "RK263", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C016 =  " & Refer2("秋田療養費", "RK264", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C018 =  " & Refer2("秋田療養費", "RK265", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    ' This block reads the 秋田移送費 category with IK item codes; these five columns
                    ' carry no label in the select list above.
                    sSQLUPDATE += ",G0C099 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C100 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C101 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C102 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C104 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")

                    ' Back to the 保険給付 category with two-digit item codes: T1x, T2x, T3x and T4x
                    ' fill the acupuncture and massage columns in the order listed in the SELECT.
                    sSQLUPDATE += ",G0C075 =  " & Refer2("保険給付", "T11", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C076 =  " & Refer2("保険給付", "T12", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C077 =  " & Refer2("保険給付", "T13", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C078 =  " & Refer2("保険給付", "T21", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C079 =  " & Refer2("保険給付", "T22", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C080 =  " & Refer2("保険給付", "T23", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C081 =  " & Refer2("保険給付", "T31", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C082 =  " & Refer2("保険給付", "T32", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C083 =  " & Refer2("保険給付", "T33", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C087 =  " & Refer2("保険給付", "T41", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C088 =  " & Refer2("保険給付", "T42", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C089 =  " & Refer2("保険給付", "T43", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")

                    ' The re-listed benefit columns take 保険給付 items T261–T273, two of which are
                    ' also read for the inpatient-day columns earlier in this statement.
                    sSQLUPDATE += ",G0C107 =  " & Refer2("保険給付", "T261", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C108 =  " & Refer2("保険給付", "T262", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C109 =  " & Refer2("保険給付", "T263", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C110 =  " & Refer2("保険給付", "T271", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C111 =  " & Refer2("保険給付", "T272", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")
                    sSQLUPDATE += ",G0C112 =  " & Refer2("保険給付", "T273", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 0")


                    ' These totals are written as a literal 0 on every pass rather than looked up,
                    ' so whatever they held before is cleared.
                    sSQLUPDATE += ",G0C144 = 0"         '-療養給付費(医科院外)
                    sSQLUPDATE += ",G0C145 = 0"         '-療養給付費(歯科)
                    sSQLUPDATE += ",G0C146 = 0"         '-療養給付費(調剤)
                    sSQLUPDATE += ",G0C147 = 0"         '-（調剤）件数
                    sSQLUPDATE += ",G0C150 = 0"         '総件数（本体＋調剤）

                    ' The WHERE clause has no DIV term, so the update writes to every DIV row
                    ' sharing this TUKI, TCD and HCD. When several such rows were selected, the
                    ' same statement runs once for each of them.
                    sSQLUPDATE += " where TUKI = '" & reader.Item("tb1_TUKI") & "' and TCD = " & reader.Item("tb1_TCD") & " and HCD = " & reader.Item("tb1_HCD") & ";"
                    ' Each row's update runs on its own as soon as it is built; an error in a
                    ' later row does not undo earlier updates from this method.
                    _database.ExecuteSql(sSQLUPDATE)
                Loop
            End If
            ' Reached only after every selected row has been updated, or straight away when the
            ' select found no rows.
            Retbool = True
        Catch ex As Exception
            ' The method name is put in front of the original message, and the caught exception is
            ' kept as InnerException so its stack trace still reaches the caller.
            Throw New Exception("月報転記1_前 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, closing the reader so the select's resources are
            ' released even when an update throws.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        ' Only reached without an exception, so the value returned here is True.
        Return Retbool
    End Function
End Class
