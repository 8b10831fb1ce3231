' Recomputes the derived total and remainder columns of TFPDDATA for every row that matches one
' TUKI, TCD, HCD and DIV combination. The method builds one SELECT of the key PKSEQ and the T
' columns and reads the result through Database.ExecuteSql2. For each row it converts the needed
' inputs to Decimal, derives the new values in memory and sends one UPDATE keyed by PKSEQ through
' Database.ExecuteSql. Values that feed other values (the new T51, T52, T53, T58, the item-5
' remainders and T261 to T266) are computed before the UPDATE text is built, so the UPDATE never
' relies on the stored copies of those columns. The function returns True once the loop ends and
' otherwise throws.
Imports System.Data.Odbc

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' 機能          :計算項目更新処理
    ''' </summary>
    Public Function TGFD更(ByVal TUKI As String, ByVal TCD As Integer,
                          ByVal HCD As Integer, ByVal gDIV As Integer) As Boolean
        'V5.1 コピー用データリーダー
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Holds the SELECT text, which is built once per call, whereas the UPDATE text in
        ' sSqlString is started again from scratch for every row read.
        Dim sSql As String

        'V5.1
        Dim sSqlString As String

        ' Starting value of the result. The Catch below rethrows every exception, so a caller
        ' never actually receives False: the call either reaches the True assignment after the
        ' loop or throws.
        TGFD更 = False

        ' The query is assembled piece by piece, and each column is given a tb1_ alias. The reader
        ' below looks values up only by those alias names, so renaming an alias here means
        ' changing the matching dr(...) lookup as well.
        sSql = "select "

        '主キー
        sSql = sSql & " tb1.PKSEQ as tb1_PKSEQ"
        ' The T columns follow the pattern T<group><item>, for example T11, T12 and T13 for group
        ' 1 or T161 to T166 for group 16. The update combines them either across groups with the
        ' same item digit, as in T51 = T11 + T21 + T31 + T41, or within one group, as in T165 =
        ' T163 - T164 - T166.
        sSql = sSql & ",tb1.T11 as tb1_T11"
        sSql = sSql & ",tb1.T12 as tb1_T12"
        sSql = sSql & ",tb1.T13 as tb1_T13"
        sSql = sSql & ",tb1.T21 as tb1_T21"
        sSql = sSql & ",tb1.T22 as tb1_T22"
        sSql = sSql & ",tb1.T23 as tb1_T23"
        sSql = sSql & ",tb1.T31 as tb1_T31"
        sSql = sSql & ",tb1.T32 as tb1_T32"
        sSql = sSql & ",tb1.T33 as tb1_T33"
        sSql = sSql & ",tb1.T41 as tb1_T41"
        sSql = sSql & ",tb1.T42 as tb1_T42"
        sSql = sSql & ",tb1.T43 as tb1_T43"
        sSql = sSql & ",tb1.T51 as tb1_T51"
        sSql = sSql & ",tb1.T52 as tb1_T52"
        sSql = sSql & ",tb1.T53 as tb1_T53"
        sSql = sSql & ",tb1.T54 as tb1_T54"
        sSql = sSql & ",tb1.T55 as tb1_T55"
        sSql = sSql & ",tb1.T56 as tb1_T56"
        sSql = sSql & ",tb1.T57 as tb1_T57"
        sSql = sSql & ",tb1.T58 as tb1_T58"
        ' Groups 6 to 14 are subtracted item by item from group 5 to give the group-15 remainders,
        ' and their item-8 columns (T68, T78 and so on up to T148) are also added together to form
        ' the new T58.
        sSql = sSql & ",tb1.T61 as tb1_T61"
        sSql = sSql & ",tb1.T62 as tb1_T62"
        sSql = sSql & ",tb1.T63 as tb1_T63"
        sSql = sSql & ",tb1.T64 as tb1_T64"
        sSql = sSql & ",tb1.T65 as tb1_T65"
        sSql = sSql & ",tb1.T66 as tb1_T66"
        sSql = sSql & ",tb1.T67 as tb1_T67"
        sSql = sSql & ",tb1.T68 as tb1_T68"
        sSql = sSql & ",tb1.T71 as tb1_T71"
        sSql = sSql & ",tb1.T72 as tb1_T72"
        sSql = sSql & ",tb1.T73 as tb1_T73"
        sSql = sSql & ",tb1.T74 as tb1_T74"
        sSql = sSql & ",tb1.T75 as tb1_T75"
        sSql = sSql & ",tb1.T76 as tb1_T76"
        sSql = sSql & ",tb1.T77 as tb1_T77"
        sSql = sSql & ",tb1.T78 as tb1_T78"
        sSql = sSql & ",tb1.T81 as tb1_T81"
        sSql = sSql & ",tb1.T82 as tb1_T82"
        sSql = sSql & ",tb1.T83 as tb1_T83"
        sSql = sSql & ",tb1.T84 as tb1_T84"
        sSql = sSql & ",tb1.T85 as tb1_T85"
        sSql = sSql & ",tb1.T86 as tb1_T86"
        sSql = sSql & ",tb1.T87 as tb1_T87"
        sSql = sSql & ",tb1.T88 as tb1_T88"
        sSql = sSql & ",tb1.T91 as tb1_T91"
        sSql = sSql & ",tb1.T92 as tb1_T92"
        sSql = sSql & ",tb1.T93 as tb1_T93"
        sSql = sSql & ",tb1.T94 as tb1_T94"
        sSql = sSql & ",tb1.T95 as tb1_T95"
        sSql = sSql & ",tb1.T96 as tb1_T96"
        sSql = sSql & ",tb1.T97 as tb1_T97"
        sSql = sSql & ",tb1.T98 as tb1_T98"
        sSql = sSql & ",tb1.T101 as tb1_T101"
        sSql = sSql & ",tb1.T102 as tb1_T102"
        sSql = sSql & ",tb1.T103 as tb1_T103"
        sSql = sSql & ",tb1.T104 as tb1_T104"
        sSql = sSql & ",tb1.T105 as tb1_T105"
        sSql = sSql & ",tb1.T106 as tb1_T106"
        sSql = sSql & ",tb1.T107 as tb1_T107"
        sSql = sSql & ",tb1.T108 as tb1_T108"
        sSql = sSql & ",tb1.T111 as tb1_T111"
        sSql = sSql & ",tb1.T112 as tb1_T112"
        sSql = sSql & ",tb1.T113 as tb1_T113"
        sSql = sSql & ",tb1.T114 as tb1_T114"
        sSql = sSql & ",tb1.T115 as tb1_T115"
        sSql = sSql & ",tb1.T116 as tb1_T116"
        sSql = sSql & ",tb1.T117 as tb1_T117"
        sSql = sSql & ",tb1.T118 as tb1_T118"
        sSql = sSql & ",tb1.T121 as tb1_T121"
        sSql = sSql & ",tb1.T122 as tb1_T122"
        sSql = sSql & ",tb1.T123 as tb1_T123"
        sSql = sSql & ",tb1.T124 as tb1_T124"
        sSql = sSql & ",tb1.T125 as tb1_T125"
        sSql = sSql & ",tb1.T126 as tb1_T126"
        sSql = sSql & ",tb1.T127 as tb1_T127"
        sSql = sSql & ",tb1.T128 as tb1_T128"
        sSql = sSql & ",tb1.T131 as tb1_T131"
        sSql = sSql & ",tb1.T132 as tb1_T132"
        sSql = sSql & ",tb1.T133 as tb1_T133"
        sSql = sSql & ",tb1.T134 as tb1_T134"
        sSql = sSql & ",tb1.T135 as tb1_T135"
        sSql = sSql & ",tb1.T136 as tb1_T136"
        sSql = sSql & ",tb1.T137 as tb1_T137"
        sSql = sSql & ",tb1.T138 as tb1_T138"
        sSql = sSql & ",tb1.T141 as tb1_T141"
        sSql = sSql & ",tb1.T142 as tb1_T142"
        sSql = sSql & ",tb1.T143 as tb1_T143"
        sSql = sSql & ",tb1.T144 as tb1_T144"
        sSql = sSql & ",tb1.T145 as tb1_T145"
        sSql = sSql & ",tb1.T146 as tb1_T146"
        sSql = sSql & ",tb1.T147 as tb1_T147"
        sSql = sSql & ",tb1.T148 as tb1_T148"
        ' The update overwrites T151 to T158 with values computed from other columns, so whatever
        ' they held before has no effect on the result of this method.
        sSql = sSql & ",tb1.T151 as tb1_T151"
        sSql = sSql & ",tb1.T152 as tb1_T152"
        sSql = sSql & ",tb1.T153 as tb1_T153"
        sSql = sSql & ",tb1.T154 as tb1_T154"
        sSql = sSql & ",tb1.T155 as tb1_T155"
        sSql = sSql & ",tb1.T156 as tb1_T156"
        sSql = sSql & ",tb1.T157 as tb1_T157"
        sSql = sSql & ",tb1.T158 as tb1_T158"
        ' Groups 16 to 25 carry six items each. Item 5 of each of these groups (T165, T175 and so
        ' on up to T255) is overwritten with item 3 minus items 4 and 6 of the same group.
        sSql = sSql & ",tb1.T161 as tb1_T161"
        sSql = sSql & ",tb1.T162 as tb1_T162"
        sSql = sSql & ",tb1.T163 as tb1_T163"
        sSql = sSql & ",tb1.T164 as tb1_T164"
        sSql = sSql & ",tb1.T165 as tb1_T165"
        sSql = sSql & ",tb1.T166 as tb1_T166"
        sSql = sSql & ",tb1.T171 as tb1_T171"
        sSql = sSql & ",tb1.T172 as tb1_T172"
        sSql = sSql & ",tb1.T173 as tb1_T173"
        sSql = sSql & ",tb1.T174 as tb1_T174"
        sSql = sSql & ",tb1.T175 as tb1_T175"
        sSql = sSql & ",tb1.T176 as tb1_T176"
        sSql = sSql & ",tb1.T181 as tb1_T181"
        sSql = sSql & ",tb1.T182 as tb1_T182"
        sSql = sSql & ",tb1.T183 as tb1_T183"
        sSql = sSql & ",tb1.T184 as tb1_T184"
        sSql = sSql & ",tb1.T185 as tb1_T185"
        sSql = sSql & ",tb1.T186 as tb1_T186"
        sSql = sSql & ",tb1.T191 as tb1_T191"
        sSql = sSql & ",tb1.T192 as tb1_T192"
        sSql = sSql & ",tb1.T193 as tb1_T193"
        sSql = sSql & ",tb1.T194 as tb1_T194"
        sSql = sSql & ",tb1.T195 as tb1_T195"
        sSql = sSql & ",tb1.T196 as tb1_T196"
        sSql = sSql & ",tb1.T201 as tb1_T201"
        sSql = sSql & ",tb1.T202 as tb1_T202"
        sSql = sSql & ",tb1.T203 as tb1_T203"
        sSql = sSql & ",tb1.T204 as tb1_T204"
        sSql = sSql & ",tb1.T205 as tb1_T205"
        sSql = sSql & ",tb1.T206 as tb1_T206"
        sSql = sSql & ",tb1.T211 as tb1_T211"
        sSql = sSql & ",tb1.T212 as tb1_T212"
        sSql = sSql & ",tb1.T213 as tb1_T213"
        sSql = sSql & ",tb1.T214 as tb1_T214"
        sSql = sSql & ",tb1.T215 as tb1_T215"
        sSql = sSql & ",tb1.T216 as tb1_T216"
        sSql = sSql & ",tb1.T221 as tb1_T221"
        sSql = sSql & ",tb1.T222 as tb1_T222"
        sSql = sSql & ",tb1.T223 as tb1_T223"
        sSql = sSql & ",tb1.T224 as tb1_T224"
        sSql = sSql & ",tb1.T225 as tb1_T225"
        sSql = sSql & ",tb1.T226 as tb1_T226"
        sSql = sSql & ",tb1.T231 as tb1_T231"
        sSql = sSql & ",tb1.T232 as tb1_T232"
        sSql = sSql & ",tb1.T233 as tb1_T233"
        sSql = sSql & ",tb1.T234 as tb1_T234"
        sSql = sSql & ",tb1.T235 as tb1_T235"
        sSql = sSql & ",tb1.T236 as tb1_T236"
        sSql = sSql & ",tb1.T241 as tb1_T241"
        sSql = sSql & ",tb1.T242 as tb1_T242"
        sSql = sSql & ",tb1.T243 as tb1_T243"
        sSql = sSql & ",tb1.T244 as tb1_T244"
        sSql = sSql & ",tb1.T245 as tb1_T245"
        sSql = sSql & ",tb1.T246 as tb1_T246"
        sSql = sSql & ",tb1.T251 as tb1_T251"
        sSql = sSql & ",tb1.T252 as tb1_T252"
        sSql = sSql & ",tb1.T253 as tb1_T253"
        sSql = sSql & ",tb1.T254 as tb1_T254"
        sSql = sSql & ",tb1.T255 as tb1_T255"
        sSql = sSql & ",tb1.T256 as tb1_T256"
        ' T261 to T266 are overwritten with the item-by-item sums of groups 16 to 25. For example,
        ' T261 adds T161, T171 and so on up to T251, and T265 adds the freshly computed item-5
        ' remainders rather than the values stored for them.
        sSql = sSql & ",tb1.T261 as tb1_T261"
        sSql = sSql & ",tb1.T262 as tb1_T262"
        sSql = sSql & ",tb1.T263 as tb1_T263"
        sSql = sSql & ",tb1.T264 as tb1_T264"
        sSql = sSql & ",tb1.T265 as tb1_T265"
        sSql = sSql & ",tb1.T266 as tb1_T266"
        ' Group 27 serves as input, except T275, which is rewritten as T273 minus T274 minus T276,
        ' the same rule as for the item-5 columns of groups 16 to 25.
        sSql = sSql & ",tb1.T271 as tb1_T271"
        sSql = sSql & ",tb1.T272 as tb1_T272"
        sSql = sSql & ",tb1.T273 as tb1_T273"
        sSql = sSql & ",tb1.T274 as tb1_T274"
        sSql = sSql & ",tb1.T275 as tb1_T275"
        sSql = sSql & ",tb1.T276 as tb1_T276"
        ' T281 to T288 form the last totals. T281 and T282 add T271 and T272 to the new T51 and
        ' T52. T283 to T286 add the group-26 sum and the group-27 value to the group-5 value of
        ' the same item. T287 copies T57, and T288 copies the new T58.
        sSql = sSql & ",tb1.T281 as tb1_T281"
        sSql = sSql & ",tb1.T282 as tb1_T282"
        sSql = sSql & ",tb1.T283 as tb1_T283"
        sSql = sSql & ",tb1.T284 as tb1_T284"
        sSql = sSql & ",tb1.T285 as tb1_T285"
        sSql = sSql & ",tb1.T286 as tb1_T286"
        sSql = sSql & ",tb1.T287 as tb1_T287"
        sSql = sSql & ",tb1.T288 as tb1_T288"


        ' Only rows matching all four arguments are processed. If several rows match, each one is
        ' recomputed and updated separately under its own PKSEQ.
        sSql = sSql & " from TFPDDATA as tb1"
        ' TUKI is the only text value in the filter. Doubling each single quote keeps a value such
        ' as O'K inside the literal as 'O''K' rather than ending the literal early.
        sSql = sSql & " where tb1.TUKI = '" & Replace(TUKI, "'", "''") & "'"
        ' TCD, HCD and gDIV are Integers, so they are appended as plain digits without quotes.
        ' Note that gDIV is matched against the DIV column.
        sSql = sSql & " and tb1.TCD = " & TCD
        sSql = sSql & " and tb1.HCD = " & HCD
        sSql = sSql & " and tb1.DIV = " & gDIV
        ' The statement ends with a semicolon, the same way each per-row UPDATE built in the loop
        ' is terminated.
        sSql = sSql & ";"

        ' The read and every per-row update all run inside this block. If an update fails partway
        ' through, this method does not roll back the rows already updated earlier in the loop.
        ' The Finally still closes the reader.
        Try

            'データリーダー取得
            dr = Database.ExecuteSql2(sSql, -1)

            'ドキュメント毎
            If dr.HasRows = True Then
                ' Each pass handles one matching row. When HasRows is false the loop is skipped
                ' entirely and the function still returns True, so finding no matching data is not
                ' treated as an error.
                While dr.Read = True

                    'T51 = T11 + T21 + T31 + T41
                    Dim rT11 As Decimal = dr("tb1_T11")
                    ' Each value arrives as Object and is converted implicitly to Decimal, which
                    ' keeps the sums and differences exact. A NULL column comes back as DBNull,
                    ' and converting that to Decimal throws. The exception lands in the Catch and
                    ' ends the whole call, including any rows not yet reached.
                    Dim rT21 As Decimal = dr("tb1_T21")
                    ' T58 is never read from the row. Its new value is the sum of the item-8
                    ' columns of groups 6 to 14, and T288 is then set to that same sum.
                    Dim rT31 As Decimal = dr("tb1_T31")
                    ' The derived values must exist before the UPDATE text is built, because
                    ' several update terms reuse them. For example, T283 needs both the new T53
                    ' and the new T263, and T285 needs the new T265 and the new T275.
                    Dim rT41 As Decimal = dr("tb1_T41")
                    'T52 = T12 + T22 + T32
                    Dim rT12 As Decimal = dr("tb1_T12")
                    ' Only the inputs each formula needs are read. Computed columns such as T51,
                    ' T165 or T261 are never read back, so every update starts from the raw inputs
                    ' of this row and gives the same result if the method runs again.
                    Dim rT22 As Decimal = dr("tb1_T22")
                    ' Example for the last totals: with a new T51 of 100 and T271 of 7, T281
                    ' becomes 107. T285 adds T55, the new T265 and the new T275, not the T275
                    ' currently stored.
                    Dim rT32 As Decimal = dr("tb1_T32")
                    'T53 = T13 + T23 + T33 + T43
                    Dim rT13 As Decimal = dr("tb1_T13")
                    ' Worked example for the first three totals: with T11=10, T21=20, T31=30 and
                    ' T41=40, the new T51 is 100. T52 takes only T12, T22 and T32, so it has no
                    ' group-4 term.
                    Dim rT23 As Decimal = dr("tb1_T23")
                    ' Each Decimal is appended to the UPDATE text with &, which turns it into its
                    ' string form. The statement therefore carries literal numbers rather than
                    ' parameters.
                    Dim rT33 As Decimal = dr("tb1_T33")
                    ' T53 adds T43 in the same way that T51 adds T41, whereas T52 draws only on
                    ' groups 1 to 3.
                    Dim rT43 As Decimal = dr("tb1_T43")
                    'T54, T55, T56, T57
                    Dim rT54 As Decimal = dr("tb1_T54")
                    ' T54 to T57 are not rebuilt from groups 1 to 4 the way T51 to T53 are. Their
                    ' stored values are used directly as the starting point for the T154 to T157
                    ' remainders and for T284 to T287.
                    Dim rT55 As Decimal = dr("tb1_T55")
                    ' Example for a group-15 remainder: if the new T51 is 100 and T61, T71, T81,
                    ' T91, T101, T111, T121, T131 and T141 are 5 each, T151 becomes 100 - 45 = 55.
                    ' T152 and T153 likewise start from the freshly computed T52 and T53, not from
                    ' their stored values.
                    Dim rT56 As Decimal = dr("tb1_T56")
                    ' Example for an item-5 column: T163=500, T164=120 and T166=80 give T165 = 500
                    ' - 120 - 80 = 300. The result goes negative when items 4 and 6 together
                    ' exceed item 3, and it then flows into T265 and through it into T285.
                    Dim rT57 As Decimal = dr("tb1_T57")
                    'T61
                    Dim rT61 As Decimal = dr("tb1_T61")
                    'T62
                    Dim rT62 As Decimal = dr("tb1_T62")
                    'T63
                    Dim rT63 As Decimal = dr("tb1_T63")
                    'T64
                    Dim rT64 As Decimal = dr("tb1_T64")
                    'T65
                    Dim rT65 As Decimal = dr("tb1_T65")
                    'T66
                    Dim rT66 As Decimal = dr("tb1_T66")
                    'T67
                    Dim rT67 As Decimal = dr("tb1_T67")
                    'T68
                    Dim rT68 As Decimal = dr("tb1_T68")
                    'T71
                    Dim rT71 As Decimal = dr("tb1_T71")
                    'T72
                    Dim rT72 As Decimal = dr("tb1_T72")
                    'T73
                    Dim rT73 As Decimal = dr("tb1_T73")
                    'T74
                    Dim rT74 As Decimal = dr("tb1_T74")
                    'T75
                    Dim rT75 As Decimal = dr("tb1_T75")
                    'T76
                    Dim rT76 As Decimal = dr("tb1_T76")
                    'T77
                    Dim rT77 As Decimal = dr("tb1_T77")
                    'T78
                    Dim rT78 As Decimal = dr("tb1_T78")
                    'T81
                    Dim rT81 As Decimal = dr("tb1_T81")
                    'T82
                    Dim rT82 As Decimal = dr("tb1_T82")
                    'T83
                    Dim rT83 As Decimal = dr("tb1_T83")
                    'T84
                    Dim rT84 As Decimal = dr("tb1_T84")
                    'T85
                    Dim rT85 As Decimal = dr("tb1_T85")
                    'T86
                    Dim rT86 As Decimal = dr("tb1_T86")
                    'T87
                    Dim rT87 As Decimal = dr("tb1_T87")
                    'T88
                    Dim rT88 As Decimal = dr("tb1_T88")
                    'T91
                    Dim rT91 As Decimal = dr("tb1_T91")
                    'T92
                    Dim rT92 As Decimal = dr("tb1_T92")
                    'T93
                    Dim rT93 As Decimal = dr("tb1_T93")
                    'T94
                    Dim rT94 As Decimal = dr("tb1_T94")
                    'T95
                    Dim rT95 As Decimal = dr("tb1_T95")
                    'T96
                    Dim rT96 As Decimal = dr("tb1_T96")
                    'T97
                    Dim rT97 As Decimal = dr("tb1_T97")
                    'T98
                    Dim rT98 As Decimal = dr("tb1_T98")
                    'T101
                    Dim rT101 As Decimal = dr("tb1_T101")
                    'T102
                    Dim rT102 As Decimal = dr("tb1_T102")
                    'T103
                    Dim rT103 As Decimal = dr("tb1_T103")
                    'T104
                    Dim rT104 As Decimal = dr("tb1_T104")
                    'T105
                    Dim rT105 As Decimal = dr("tb1_T105")
                    'T106
                    Dim rT106 As Decimal = dr("tb1_T106")
                    'T107
                    Dim rT107 As Decimal = dr("tb1_T107")
                    'T108
                    Dim rT108 As Decimal = dr("tb1_T108")
                    'T111
                    Dim rT111 As Decimal = dr("tb1_T111")
                    'T112
                    Dim rT112 As Decimal = dr("tb1_T112")
                    'T113
                    Dim rT113 As Decimal = dr("tb1_T113")
                    'T114
                    Dim rT114 As Decimal = dr("tb1_T114")
                    'T115
                    Dim rT115 As Decimal = dr("tb1_T115")
                    'T116
                    Dim rT116 As Decimal = dr("tb1_T116")
                    'T117
                    Dim rT117 As Decimal = dr("tb1_T117")
                    'T118
                    Dim rT118 As Decimal = dr("tb1_T118")
                    'T121
                    Dim rT121 As Decimal = dr("tb1_T121")
                    'T122
                    Dim rT122 As Decimal = dr("tb1_T122")
                    'T123
                    Dim rT123 As Decimal = dr("tb1_T123")
                    'T124
                    Dim rT124 As Decimal = dr("tb1_T124")
                    'T125
                    Dim rT125 As Decimal = dr("tb1_T125")
                    'T126
                    Dim rT126 As Decimal = dr("tb1_T126")
                    'T127
                    Dim rT127 As Decimal = dr("tb1_T127")
                    'T128
                    Dim rT128 As Decimal = dr("tb1_T128")
                    'T131
                    Dim rT131 As Decimal = dr("tb1_T131")
                    'T132
                    Dim rT132 As Decimal = dr("tb1_T132")
                    'T133
                    Dim rT133 As Decimal = dr("tb1_T133")
                    'T134
                    Dim rT134 As Decimal = dr("tb1_T134")
                    'T135
                    Dim rT135 As Decimal = dr("tb1_T135")
                    'T136
                    Dim rT136 As Decimal = dr("tb1_T136")
                    'T137
                    Dim rT137 As Decimal = dr("tb1_T137")
                    'T138
                    Dim rT138 As Decimal = dr("tb1_T138")
                    'T141
                    Dim rT141 As Decimal = dr("tb1_T141")
                    'T142
                    Dim rT142 As Decimal = dr("tb1_T142")
                    'T143
                    Dim rT143 As Decimal = dr("tb1_T143")
                    'T144
                    Dim rT144 As Decimal = dr("tb1_T144")
                    'T145
                    Dim rT145 As Decimal = dr("tb1_T145")
                    'T146
                    Dim rT146 As Decimal = dr("tb1_T146")
                    'T147
                    Dim rT147 As Decimal = dr("tb1_T147")
                    'T148
                    Dim rT148 As Decimal = dr("tb1_T148")
                    'T161
                    Dim rT161 As Decimal = dr("tb1_T161")
                    'T162
                    Dim rT162 As Decimal = dr("tb1_T162")
                    'T163
                    Dim rT163 As Decimal = dr("tb1_T163")
                    'T164
                    Dim rT164 As Decimal = dr("tb1_T164")
                    'T166
                    Dim rT166 As Decimal = dr("tb1_T166")
                    'T171
                    Dim rT171 As Decimal = dr("tb1_T171")
                    'T172
                    Dim rT172 As Decimal = dr("tb1_T172")
                    'T173
                    Dim rT173 As Decimal = dr("tb1_T173")
                    'T174
                    Dim rT174 As Decimal = dr("tb1_T174")
                    'T176
                    Dim rT176 As Decimal = dr("tb1_T176")
                    'T181
                    Dim rT181 As Decimal = dr("tb1_T181")
                    'T182
                    Dim rT182 As Decimal = dr("tb1_T182")
                    'T183
                    Dim rT183 As Decimal = dr("tb1_T183")
                    'T184
                    Dim rT184 As Decimal = dr("tb1_T184")
                    'T186
                    Dim rT186 As Decimal = dr("tb1_T186")
                    'T191
                    Dim rT191 As Decimal = dr("tb1_T191")
                    'T192
                    Dim rT192 As Decimal = dr("tb1_T192")
                    'T193
                    Dim rT193 As Decimal = dr("tb1_T193")
                    'T194
                    Dim rT194 As Decimal = dr("tb1_T194")
                    'T196
                    Dim rT196 As Decimal = dr("tb1_T196")
                    'T201
                    Dim rT201 As Decimal = dr("tb1_T201")
                    'T202
                    Dim rT202 As Decimal = dr("tb1_T202")
                    'T203
                    Dim rT203 As Decimal = dr("tb1_T203")
                    'T204
                    Dim rT204 As Decimal = dr("tb1_T204")
                    'T206
                    Dim rT206 As Decimal = dr("tb1_T206")
                    'T211
                    Dim rT211 As Decimal = dr("tb1_T211")
                    'T212
                    Dim rT212 As Decimal = dr("tb1_T212")
                    'T213
                    Dim rT213 As Decimal = dr("tb1_T213")
                    'T214
                    Dim rT214 As Decimal = dr("tb1_T214")
                    'T216
                    Dim rT216 As Decimal = dr("tb1_T216")
                    'T221
                    Dim rT221 As Decimal = dr("tb1_T221")
                    'T222
                    Dim rT222 As Decimal = dr("tb1_T222")
                    'T223
                    Dim rT223 As Decimal = dr("tb1_T223")
                    'T224
                    Dim rT224 As Decimal = dr("tb1_T224")
                    'T226
                    Dim rT226 As Decimal = dr("tb1_T226")
                    'T231
                    Dim rT231 As Decimal = dr("tb1_T231")
                    'T232
                    Dim rT232 As Decimal = dr("tb1_T232")
                    'T233
                    Dim rT233 As Decimal = dr("tb1_T233")
                    'T234
                    Dim rT234 As Decimal = dr("tb1_T234")
                    'T236
                    Dim rT236 As Decimal = dr("tb1_T236")
                    'T241
                    Dim rT241 As Decimal = dr("tb1_T241")
                    'T242
                    Dim rT242 As Decimal = dr("tb1_T242")
                    'T243
                    Dim rT243 As Decimal = dr("tb1_T243")
                    'T244
                    Dim rT244 As Decimal = dr("tb1_T244")
                    'T246
                    Dim rT246 As Decimal = dr("tb1_T246")
                    'T251
                    Dim rT251 As Decimal = dr("tb1_T251")
                    'T252
                    Dim rT252 As Decimal = dr("tb1_T252")
                    'T253
                    Dim rT253 As Decimal = dr("tb1_T253")
                    'T254
                    Dim rT254 As Decimal = dr("tb1_T254")
                    'T256
                    Dim rT256 As Decimal = dr("tb1_T256")
                    'T271
                    Dim rT271 As Decimal = dr("tb1_T271")
                    'T272
                    Dim rT272 As Decimal = dr("tb1_T272")
                    'T273
                    Dim rT273 As Decimal = dr("tb1_T273")
                    'T274
                    Dim rT274 As Decimal = dr("tb1_T274")
                    'T276
                    Dim rT276 As Decimal = dr("tb1_T276")

                    'T51 = T11 + T21 + T31 + T41
                    Dim wT51 As Decimal = rT11 + rT21 + rT31 + rT41
                    'T52 = T12 + T22 + T32
                    Dim wT52 As Decimal = rT12 + rT22 + rT32
                    'T53 = T13 + T23 + T33 + T43
                    Dim wT53 As Decimal = rT13 + rT23 + rT33 + rT43
                    'T58 = T68 + T78 + T88 + T98 + T108 + T118 + T128 + T138 + T148
                    Dim wT58 As Decimal = rT68 + rT78 + rT88 + rT98 + rT108 + rT118 + rT128 + rT138 + rT148
                    'T165 = T163 - T164 - T166
                    Dim wT165 As Decimal = rT163 - rT164 - rT166
                    'T175 = T173 - T174 - T176
                    Dim wT175 As Decimal = rT173 - rT174 - rT176
                    'T185 = T183 - T184 - T186
                    Dim wT185 As Decimal = rT183 - rT184 - rT186
                    'T195 = T193 - T194 - T196
                    Dim wT195 As Decimal = rT193 - rT194 - rT196
                    'T205 = T203 - T204 - T206
                    Dim wT205 As Decimal = rT203 - rT204 - rT206
                    'T215 = T213 - T214 - T216
                    Dim wT215 As Decimal = rT213 - rT214 - rT216
                    'T225 = T223 - T224 - T226
                    Dim wT225 As Decimal = rT223 - rT224 - rT226
                    'T235 = T233 - T234 - T236
                    Dim wT235 As Decimal = rT233 - rT234 - rT236
                    'T245 = T243 - T244 - T246
                    Dim wT245 As Decimal = rT243 - rT244 - rT246
                    'T255 = T253 - T254 - T256
                    Dim wT255 As Decimal = rT253 - rT254 - rT256
                    'T261 = T161 + T171 + T181 + T191 + T201 + T211 + T221 + T231 + T241 + T251
                    Dim wT261 As Decimal = rT161 + rT171 + rT181 + rT191 + rT201 + rT211 + rT221 + rT231 + rT241 + rT251
                    'T262 = T162 + T172 + T182 + T192 + T202 + T212 + T222 + T232 + T242 + T252
                    Dim wT262 As Decimal = rT162 + rT172 + rT182 + rT192 + rT202 + rT212 + rT222 + rT232 + rT242 + rT252
                    'T263 = T163 + T173 + T183 + T193 + T203 + T213 + T223 + T233 + T243 + T253
                    Dim wT263 As Decimal = rT163 + rT173 + rT183 + rT193 + rT203 + rT213 + rT223 + rT233 + rT243 + rT253
                    'T264 = T164 + T174 + T184 + T194 + T204 + T214 + T224 + T234 + T244 + T254
                    Dim wT264 As Decimal = rT164 + rT174 + rT184 + rT194 + rT204 + rT214 + rT224 + rT234 + rT244 + rT254
                    'T265 = T165 + T175 + T185 + T195 + T205 + T215 + T225 + T235 + T245 + T255
                    Dim wT265 As Decimal = wT165 + wT175 + wT185 + wT195 + wT205 + wT215 + wT225 + wT235 + wT245 + wT255
                    'T266 = T166 + T176 + T186 + T196 + T206 + T216 + T226 + T236 + T246 + T256
                    Dim wT266 As Decimal = rT166 + rT176 + rT186 + rT196 + rT206 + rT216 + rT226 + rT236 + rT246 + rT256
                    'T275 = T273 - T274 - T276
                    Dim wT275 As Decimal = rT273 - rT274 - rT276

                    'SQL文
                    sSqlString = "UPDATE TFPDDATA SET "
                    '計算項目 T51
                    sSqlString = sSqlString & " T51 =  " & wT51
                    '計算項目 T52
                    sSqlString = sSqlString & ",T52 =  " & wT52
                    '計算項目 T53
                    sSqlString = sSqlString & ",T53 =  " & wT53
                    '計算項目 T58
                    sSqlString = sSqlString & ",T58 =  " & wT58
                    '計算項目 T151
                    sSqlString = sSqlString & ",T151 =  " & wT51 - rT61 - rT71 - rT81 - rT91 - rT101 - rT111 - rT121 - rT131 - rT141
                    '計算項目 T152
                    sSqlString = sSqlString & ",T152 =  " & wT52 - rT62 - rT72 - rT82 - rT92 - rT102 - rT112 - rT122 - rT132 - rT142
                    '計算項目 T153
                    sSqlString = sSqlString & ",T153 =  " & wT53 - rT63 - rT73 - rT83 - rT93 - rT103 - rT113 - rT123 - rT133 - rT143
                    '計算項目 T154
                    sSqlString = sSqlString & ",T154 =  " & rT54 - rT64 - rT74 - rT84 - rT94 - rT104 - rT114 - rT124 - rT134 - rT144
                    '計算項目 T155
                    sSqlString = sSqlString & ",T155 =  " & rT55 - rT65 - rT75 - rT85 - rT95 - rT105 - rT115 - rT125 - rT135 - rT145
                    '計算項目 T156
                    sSqlString = sSqlString & ",T156 =  " & rT56 - rT66 - rT76 - rT86 - rT96 - rT106 - rT116 - rT126 - rT136 - rT146
                    '計算項目 T157
                    sSqlString = sSqlString & ",T157 =  " & rT57 - rT67 - rT77 - rT87 - rT97 - rT107 - rT117 - rT127 - rT137 - rT147
                    '計算項目 T158
                    sSqlString = sSqlString & ",T158 =  " & wT58 - rT68 - rT78 - rT88 - rT98 - rT108 - rT118 - rT128 - rT138 - rT148
                    '計算項目 T165
                    sSqlString = sSqlString & ",T165 =  " & wT165
                    '計算項目 T175
                    sSqlString = sSqlString & ",T175 =  " & wT175
                    '計算項目 T185
                    sSqlString = sSqlString & ",T185 =  " & wT185
                    '計算項目 T195
                    sSqlString = sSqlString & ",T195 =  " & wT195
                    '計算項目 T205
                    sSqlString = sSqlString & ",T205 =  " & wT205
                    '計算項目 T215
                    sSqlString = sSqlString & ",T215 =  " & wT215
                    '計算項目 T225
                    sSqlString = sSqlString & ",T225 =  " & wT225
                    '計算項目 T235
                    sSqlString = sSqlString & ",T235 =  " & wT235
                    '計算項目 T245
                    sSqlString = sSqlString & ",T245 =  " & wT245
                    '計算項目 T255
                    sSqlString = sSqlString & ",T255 =  " & wT255
                    '計算項目 T261
                    sSqlString = sSqlString & ",T261 =  " & wT261
                    '計算項目 T262
                    sSqlString = sSqlString & ",T262 =  " & wT262
                    '計算項目 T263
                    sSqlString = sSqlString & ",T263 =  " & wT263
                    '計算項目 T264
                    sSqlString = sSqlString & ",T264 =  " & wT264
                    '計算項目 T265
                    sSqlString = sSqlString & ",T265 =  " & wT265
                    '計算項目 T266
                    sSqlString = sSqlString & ",T266 =  " & wT266
                    '計算項目 T275
                    sSqlString = sSqlString & ",T275 =  " & wT275
                    '計算項目 T281
                    sSqlString = sSqlString & ",T281 =  " & wT51 + rT271
                    '計算項目 T282
                    sSqlString = sSqlString & ",T282 =  " & wT52 + rT272
                    '計算項目 T283
                    sSqlString = sSqlString & ",T283 =  " & wT53 + wT263 + rT273
                    '計算項目 T284
                    sSqlString = sSqlString & ",T284 =  " & rT54 + wT264 + rT274
                    '計算項目 T285
                    sSqlString = sSqlString & ",T285 =  " & rT55 + wT265 + wT275
                    '計算項目 T286
                    sSqlString = sSqlString & ",T286 =  " & rT56 + wT266 + rT276
                    '計算項目 T287
                    sSqlString = sSqlString & ",T287 =  " & rT57
                    '計算項目 T288
                    sSqlString = sSqlString & ",T288 =  " & wT58

                    ' The key comes from the same reader row, so each UPDATE touches only rows
                    ' with the PKSEQ whose inputs were just used. sSqlString restarts at UPDATE on
                    ' every pass, so nothing carries over from one row's statement into the next.
                    sSqlString += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    'SQL実行
                    Database.ExecuteSql(sSqlString, -1)
                End While
            End If

            '更新フラグON
            TGFD更 = True

        Catch ex As Exception
            ' The message gains the method name as a prefix, and the original exception is kept as
            ' InnerException. The caller therefore sees where the failure happened without losing
            ' the database error or its stack.
            Throw New Exception("TGFD更 " & ex.Message, ex)
        Finally
            ' dr stays Nothing when ExecuteSql2 throws before returning, hence the check.
            ' Otherwise the reader is disposed whether the loop finished or failed.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
