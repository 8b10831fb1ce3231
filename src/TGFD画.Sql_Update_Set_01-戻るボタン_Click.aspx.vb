Partial Public Class TGFD画
    Inherits System.Web.UI.Page

    '擬制標準所得総額    
    Private Function Sql_Update_Set_01() As String
        ' The function name doubles as the string being built: each statement appends one more
        ' "column = value" pair, and whatever it holds at End Function is returned. Every value
        ' goes through Decimal.Parse with the default Number style under the current culture.
        ' Blank or non-numeric text in any of these controls therefore throws a FormatException,
        ' and no statement is returned. The parsed value is written back out with
        ' Decimal.ToString, giving a plain numeric literal.
        Sql_Update_Set_01 = "UPDATE TFPDDATA SET "
        ' Only this first pair lacks a leading comma; every later pair begins with one, so a
        ' column added at the front must move the comma. Worked case: text "1,500" parses to 1500,
        ' since thousands separators are allowed, giving "UPDATE TFPDDATA SET  T11 =  1500".
        Sql_Update_Set_01 = Sql_Update_Set_01 & " T11 =  " & Decimal.Parse(Item11Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T12 =  " & Decimal.Parse(Item12Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T13 =  " & Decimal.Parse(Item13Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T21 =  " & Decimal.Parse(Item21Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T22 =  " & Decimal.Parse(Item22Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T23 =  " & Decimal.Parse(Item23Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T31 =  " & Decimal.Parse(Item31Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T32 =  " & Decimal.Parse(Item32Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T33 =  " & Decimal.Parse(Item33Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T41 =  " & Decimal.Parse(Item41Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T42 =  " & Decimal.Parse(Item42Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T43 =  " & Decimal.Parse(Item43Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T51 =  " & Decimal.Parse(Item51Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T52 =  " & Decimal.Parse(Item52Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T53 =  " & Decimal.Parse(Item53Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T54 =  " & Decimal.Parse(Item54Input.Text).ToString
        ' T57 comes before T55 and T56 here and in each later block of eight. SQL assigns SET
        ' columns by name, so this order carries no meaning.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T57 =  " & Decimal.Parse(Item57Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T55 =  " & Decimal.Parse(Item55Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T56 =  " & Decimal.Parse(Item56Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T58 =  " & Decimal.Parse(Item58Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T61 =  " & Decimal.Parse(ElderlyInput1.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T62 =  " & Decimal.Parse(ElderlyInput2.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T63 =  " & Decimal.Parse(ElderlyInput3.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T64 =  " & Decimal.Parse(ElderlyInput4.Text).ToString
        ' Here the control number and the column suffix part ways: ElderlyInput5 feeds T67, and
        ' ElderlyInput6 and 7 feed T65 and T66. The Infant group below follows the same shift, so
        ' keep this mapping when adding or renaming controls.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T67 =  " & Decimal.Parse(ElderlyInput5.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T65 =  " & Decimal.Parse(ElderlyInput6.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T66 =  " & Decimal.Parse(ElderlyInput7.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T68 =  " & Decimal.Parse(ElderlyInput8.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T71 =  " & Decimal.Parse(Item71Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T72 =  " & Decimal.Parse(Item72Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T73 =  " & Decimal.Parse(Item73Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T74 =  " & Decimal.Parse(Item74Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T77 =  " & Decimal.Parse(Item77Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T75 =  " & Decimal.Parse(Item75Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T76 =  " & Decimal.Parse(Item76Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T78 =  " & Decimal.Parse(Item78Input.Text).ToString
        '内書き（内訳）
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T81 =  " & Decimal.Parse(InfantInput1.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T82 =  " & Decimal.Parse(InfantInput2.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T83 =  " & Decimal.Parse(InfantInput3.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T84 =  " & Decimal.Parse(InfantInput4.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T87 =  " & Decimal.Parse(InfantInput5.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T85 =  " & Decimal.Parse(InfantInput6.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T86 =  " & Decimal.Parse(InfantInput7.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T88 =  " & Decimal.Parse(InfantInput8.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T91 =  " & Decimal.Parse(Item91Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T92 =  " & Decimal.Parse(Item92Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T93 =  " & Decimal.Parse(Item93Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T94 =  " & Decimal.Parse(Item94Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T97 =  " & Decimal.Parse(Item97Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T95 =  " & Decimal.Parse(Item95Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T96 =  " & Decimal.Parse(Item96Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T98 =  " & Decimal.Parse(Item98Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T101 =  " & Decimal.Parse(FatherChildInput1.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T102 =  " & Decimal.Parse(FatherChildInput2.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T103 =  " & Decimal.Parse(FatherChildInput3.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T104 =  " & Decimal.Parse(FatherChildInput4.Text).ToString
        ' Unlike the Elderly and Infant groups, this group's control numbers match the column
        ' suffixes, with FatherChildInput7 feeding T107.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T107 =  " & Decimal.Parse(FatherChildInput7.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T105 =  " & Decimal.Parse(FatherChildInput5.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T106 =  " & Decimal.Parse(FatherChildInput6.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T108 =  " & Decimal.Parse(FatherChildInput8.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T111 =  " & Decimal.Parse(Item111Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T112 =  " & Decimal.Parse(Item112Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T113 =  " & Decimal.Parse(Item113Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T114 =  " & Decimal.Parse(Item114Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T117 =  " & Decimal.Parse(Item117Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T115 =  " & Decimal.Parse(Item115Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T116 =  " & Decimal.Parse(Item116Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T118 =  " & Decimal.Parse(Item118Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T121 =  " & Decimal.Parse(Item121Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T122 =  " & Decimal.Parse(Item122Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T123 =  " & Decimal.Parse(Item123Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T124 =  " & Decimal.Parse(Item124Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T127 =  " & Decimal.Parse(Item127Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T125 =  " & Decimal.Parse(Item125Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T126 =  " & Decimal.Parse(Item126Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T128 =  " & Decimal.Parse(Item128Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T131 =  " & Decimal.Parse(Item131Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T132 =  " & Decimal.Parse(Item132Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T133 =  " & Decimal.Parse(Item133Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T134 =  " & Decimal.Parse(Item134Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T137 =  " & Decimal.Parse(Item137Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T135 =  " & Decimal.Parse(Item135Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T136 =  " & Decimal.Parse(Item136Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T138 =  " & Decimal.Parse(Item138Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T141 =  " & Decimal.Parse(Item141Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T142 =  " & Decimal.Parse(Item142Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T143 =  " & Decimal.Parse(Item143Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T144 =  " & Decimal.Parse(Item144Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T147 =  " & Decimal.Parse(Item147Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T145 =  " & Decimal.Parse(Item145Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T146 =  " & Decimal.Parse(Item146Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T148 =  " & Decimal.Parse(Item148Input.Text).ToString
        '注4）被扶養者がいる場合
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T151 =  " & Decimal.Parse(Item151Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T152 =  " & Decimal.Parse(Item152Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T153 =  " & Decimal.Parse(Item153Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T154 =  " & Decimal.Parse(Item154Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T157 =  " & Decimal.Parse(Item157Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T155 =  " & Decimal.Parse(Item155Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T156 =  " & Decimal.Parse(Item156Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T158 =  " & Decimal.Parse(Item158Input.Text).ToString
        ' This block has six columns, T161 to T166, with no 7 or 8 pair, as do the yearly blocks
        ' that follow up to T276.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T161 =  " & Decimal.Parse(Item161Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T162 =  " & Decimal.Parse(Item162Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T163 =  " & Decimal.Parse(Item163Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T164 =  " & Decimal.Parse(Item164Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T165 =  " & Decimal.Parse(Item165Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T166 =  " & Decimal.Parse(Item166Input.Text).ToString
        '4-6年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T171 =  " & Decimal.Parse(Item171Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T172 =  " & Decimal.Parse(Item172Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T173 =  " & Decimal.Parse(Item173Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T174 =  " & Decimal.Parse(Item174Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T175 =  " & Decimal.Parse(Item175Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T176 =  " & Decimal.Parse(Item176Input.Text).ToString
        '4-7年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T181 =  " & Decimal.Parse(Item181Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T182 =  " & Decimal.Parse(Item182Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T183 =  " & Decimal.Parse(Item183Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T184 =  " & Decimal.Parse(Item184Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T185 =  " & Decimal.Parse(Item185Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T186 =  " & Decimal.Parse(Item186Input.Text).ToString
        '4-8年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T191 =  " & Decimal.Parse(Item191Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T192 =  " & Decimal.Parse(Item192Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T193 =  " & Decimal.Parse(Item193Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T194 =  " & Decimal.Parse(Item194Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T195 =  " & Decimal.Parse(Item195Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T196 =  " & Decimal.Parse(Item196Input.Text).ToString
        '4-4年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T201 =  " & Decimal.Parse(Item201Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T202 =  " & Decimal.Parse(Item202Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T203 =  " & Decimal.Parse(Item203Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T204 =  " & Decimal.Parse(Item204Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T205 =  " & Decimal.Parse(Item205Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T206 =  " & Decimal.Parse(Item206Input.Text).ToString
        '4-5年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T211 =  " & Decimal.Parse(Item211Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T212 =  " & Decimal.Parse(Item212Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T213 =  " & Decimal.Parse(Item213Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T214 =  " & Decimal.Parse(Item214Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T215 =  " & Decimal.Parse(Item215Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T216 =  " & Decimal.Parse(Item216Input.Text).ToString
        '4-1年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T221 =  " & Decimal.Parse(Item221Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T222 =  " & Decimal.Parse(Item222Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T223 =  " & Decimal.Parse(Item223Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T224 =  " & Decimal.Parse(Item224Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T225 =  " & Decimal.Parse(Item225Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T226 =  " & Decimal.Parse(Item226Input.Text).ToString
        '4-2年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T231 =  " & Decimal.Parse(Item231Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T232 =  " & Decimal.Parse(Item232Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T233 =  " & Decimal.Parse(Item233Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T234 =  " & Decimal.Parse(Item234Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T235 =  " & Decimal.Parse(Item235Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T236 =  " & Decimal.Parse(Item236Input.Text).ToString
        '4-3年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T241 =  " & Decimal.Parse(Item241Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T242 =  " & Decimal.Parse(Item242Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T243 =  " & Decimal.Parse(Item243Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T244 =  " & Decimal.Parse(Item244Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T245 =  " & Decimal.Parse(Item245Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T246 =  " & Decimal.Parse(Item246Input.Text).ToString
        '4-9年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T251 =  " & Decimal.Parse(Item251Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T252 =  " & Decimal.Parse(Item252Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T253 =  " & Decimal.Parse(Item253Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T254 =  " & Decimal.Parse(Item254Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T255 =  " & Decimal.Parse(Item255Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T256 =  " & Decimal.Parse(Item256Input.Text).ToString
        '5-0年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T261 =  " & Decimal.Parse(Item261Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T262 =  " & Decimal.Parse(Item262Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T263 =  " & Decimal.Parse(Item263Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T264 =  " & Decimal.Parse(Item264Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T265 =  " & Decimal.Parse(Item265Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T266 =  " & Decimal.Parse(Item266Input.Text).ToString
        '5-1年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T271 =  " & Decimal.Parse(Item271Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T272 =  " & Decimal.Parse(Item272Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T273 =  " & Decimal.Parse(Item273Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T274 =  " & Decimal.Parse(Item274Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T275 =  " & Decimal.Parse(Item275Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T276 =  " & Decimal.Parse(Item276Input.Text).ToString
        '5-2年度の所得金額見込額
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T281 =  " & Decimal.Parse(Item281Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T282 =  " & Decimal.Parse(Item282Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T283 =  " & Decimal.Parse(Item283Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T284 =  " & Decimal.Parse(Item284Input.Text).ToString
        ' The final block returns to the eight-column layout, again with T287 placed before T285.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T287 =  " & Decimal.Parse(Item287Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T285 =  " & Decimal.Parse(Item285Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T286 =  " & Decimal.Parse(Item286Input.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",T288 =  " & Decimal.Parse(Item288Input.Text).ToString
        '更新チェック
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",UPDCHK = '" & _updateCheck(0) & "'"
        ' Just before this, UPDCHK is set to _updateCheck(0), the token this save leaves on the
        ' row. The key columns then select one row: the month is quoted as text, while prefecture,
        ' insurer and division are spliced in unquoted, so each must render as a numeric literal.
        Sql_Update_Set_01 = Sql_Update_Set_01 & "  where TUKI =  '" & fiscalMonth & "'  and  TCD =  " & prefectureCode.ToString & "  and  HCD =  " & insurerCode.ToString & "  and  DIV =  " & _division
        ' The row is changed only if its stored UPDCHK still equals _updateCheck(1), the token
        ' this page holds. If another save has replaced it since, the WHERE clause matches no row
        ' and nothing is updated. The result ends with a semicolon, so it is a complete statement
        ' as returned.
        Sql_Update_Set_01 = Sql_Update_Set_01 & " AND UPDCHK = '" & _updateCheck(1) & "';"
    End Function

    ''' <summary>
    ''' 登録ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' Saves the screen in steps. It validates input, then, in one transaction, updates
        ' TFPDDATA, runs the follow-up update in ClsKousin月年 and reloads the screen from the same
        ' connection. It commits only if all of these succeed.
        Dim g As New OdbcDatabase
        ' New String(8) allocates indices 0 to 8, nine slots, matching the nine elements copied to
        ' and from _updateCheck below.
        Dim wUpdChk() As String = New String(8) {} 'Session保存用
        Dim mMethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '入力チェック
        If Gamen_Check() = False Then
            ' On a validation failure nothing is connected or changed, and the tokens are left as
            ' they are.
            Exit Sub
        End If
        ' Snapshot of the concurrency tokens, taken before any database work so the catch block
        ' can put them back if the save fails part way.
        Array.Copy(_updateCheck, wUpdChk, 9)

        Try
            g.Connect("kokuho")  'DB接続
            ' Everything from here to the commit uses g and so shares this transaction. An
            ' exception in any step reaches the catch block before the commit, and all of it is
            ' rolled back.
            g.BeginTransaction()                                            'トランザクション開始
            Data_Update(g)                                                'TFPDDATA更新
            ' The follow-up update receives the same connection object, so its writes are part of
            ' this transaction. Its key properties are copied from the page before TGFD更 runs, and
            ' the division is also passed directly as the argument.
            Dim s As New ClsKousin月年(g)
            s.FiscalYear = Me.fiscalYear
            ' YearMonth takes fiscalMonth, the same value used as TUKI in the update's WHERE
            ' clause.
            s.YearMonth = Me.fiscalMonth
            s.PrefectureCode = Me.prefectureCode
            s.InsurerNumber = Me.insurerCode
            s.gdiv = Me._division
            s.TGFD更(Me._division)

            ' Reloading happens before the commit and on the same connection, so the screen is
            ' refilled with the values this transaction has just written.
            Data_Set(g)                                                   '画面再表示
            g.CommitTransaction()                                           'コミット
            戻るボタン.OnClientClick = ""

            ' The back button's client script has just been cleared. 戻るボタン_Click treats an empty
            ' OnClientClick as saved data and only logs, instead of deleting the row.
            ShowMessageBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
            ' Exit Sub inside Try still runs the Finally block, so the connection is closed on
            ' success too.
            Exit Sub
        Catch ex As Exception
            ' Restores the nine tokens saved before the attempt, then blanks element 0 and stores
            ' the array in Session under "UpdChk".
            Array.Copy(wUpdChk, _updateCheck, 9)
            _updateCheck(0) = String.Empty
            Session("UpdChk") = _updateCheck

            ' Rolls back the TFPDDATA update and the follow-up update together. The connection is
            ' still open here because Disconnect runs only in Finally.
            g.RollbackTransaction()                                         'ロールバック
            ' The client address, browser name plus version, user id, screen name, method name,
            ' exception source and exception message are fed into the shared error format for the
            ' log.
            Dim wUserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wUserAgent As String = Request.Browser.Browser + Request.Browser.Version
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, wUserHostAddress, wUserAgent, guserid, "TGFD画", mMethodName, ex.Source, ex.Message))

            ' The method name becomes the alert title and the exception text its body.
            ' ShowMessageBox strips line breaks and quotes from the body first.
            ShowMessageBox(mMethodName, ex.Message)

            Exit Sub

        Finally
            ' Runs on every exit from the Try, including the early Exit Sub after success and the
            ' one after the catch block.
            g.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' 戻るボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim wPrgId As String = "入力処理　電算リスト"
        Dim wID As String = ""
        Select Case _division
            Case 1
                wPrgId = wPrgId + "（一般）"
                wID = "FLG0101"
            Case 2
                wPrgId = wPrgId + "（70一）"
                wID = "FLG0102"
            Case 3
                wPrgId = wPrgId + "（70現）"
                wID = "FLG0103"
            Case 4
                wPrgId = wPrgId + "（未就）"
                wID = "FLG0104"
            Case 5
                wPrgId = wPrgId + "（前期）"
                wID = "FLG0105"
            Case 0
        End Select

        ' An empty OnClientClick means 登録ボタン_Click has completed a save on this page, so the exit
        ' is only logged. Otherwise the exit counts as a cancel.
        If 戻るボタン.OnClientClick = "" Then
            Call _common.Log_Put(guserid, fiscalYear, fiscalMonth, HNM.Text, "地単連合会", wPrgId, "")
        Else
            Dim cn As OdbcDatabase = New OdbcDatabase()
            Dim wsql As String
            ' The delete removes the whole TFPDDATA row for this month, prefecture, insurer and
            ' division. It is built here but executed only when the check below passes.
            wsql = "Delete From TFPDDATA Where TUKI ='" & fiscalMonth & "' And TCD = " & prefectureCode & " And HCD = " & insurerCode & " And DIV = " & _division & ";"
            ' The row is deleted only when _common.Refer2 returns 0 for this division's flag
            ' column in 地単有無表, looked up on the division 0 row with the same month, prefecture and
            ' insurer. Any other result leaves the row in place, but the cancel is still logged.
            If _common.Refer2("地単有無表", wID, "TUKI ='" & fiscalMonth & "' And TCD = " & prefectureCode & " And HCD = " & insurerCode & " And DIV = 0", "") = 0 Then
                cn.Connect("kokuho")
                Try
                    cn.ExecuteSql5(wsql, -1)
                Finally
                    ' Finally closes and disposes the connection even if the delete throws. Such
                    ' an exception still propagates, so the cancel log and the redirect below are
                    ' skipped.
                    cn.Disconnect()
                    cn.Dispose()
                End Try
            End If
            Call _common.Log_Put(guserid, fiscalYear, fiscalMonth, HNM.Text, "地単連合会", wPrgId & "（キャンセル）", "")
        End If
        ' Returns to the menu stored in gmenu, or to TG00画.aspx when gmenu is empty.
        ' Response.Redirect ends the current response, so nothing after it runs.
        If (gmenu = "") Then
            Response.Redirect("TG00画.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' 印刷画面表示
    ''' </summary>
    ''' <param name="pName"></param>
    ''' <param name="pTitle"></param>
    ''' <remarks></remarks>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Next(99999) gives 0 to 99998, padded to five digits for the script key; for example, 42
        ' becomes "Key00042". A varying key lets several calls in one request each register their
        ' own startup script, since a repeated type and key is registered only once.
        Dim RndNo As Integer = New System.Random().Next(99999)
        ' pName and pTitle are placed inside single-quoted JavaScript literals as given. The
        ' window always opens at the top left, 900 by 750, with scrollbars and resizing.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & RndNo.ToString("00000"), "<script type='text/javascript'>" &
        "window.open('" & pName & "','" &
                                               pTitle & "','" &
                                               "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''' <summary>
    ''' アラート表示
    ''' </summary>
    ''' <param name="pMsg1"></param>
    ''' <param name="pMsg2"></param>
    ''' <remarks></remarks>
    Private Sub ShowMessageBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Line breaks and both quote characters are removed from the message body so it cannot end
        ' the single-quoted JavaScript literal or split it across lines. Example: "It's\r\ndone"
        ' becomes "Itsdone".
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key is always "Mess1", and a script block with the same type and key is registered
        ' only once per request, so only the first message of a postback is shown. The VB text
        ' "\n" reaches JavaScript as an escape, putting the title and the body on separate lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>" &
                                          "alert('" & pMsg1 & "\n" &
                                                      pMsg2 & "'); </script>")
    End Sub

End Class
