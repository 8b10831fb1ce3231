' Recomputes the DIV 1 rows of 高介合算 and adds 退職振替 records for the current insurer, building SQL
' text and running it through _database. 高介合算一更 reads the DIV 1 rows that match YearMonth,
' PrefectureCode and InsurerNumber. For each one it uses Refer2 to fetch the DIV 0 row and the DIV
' 2–4 totals for the same month, prefecture and insurer, then writes the differences and check
' marks back into that row. 退職振替前 inserts a 退職振替 row for FiscalYear only when none exists yet for
' the given KBN and DIV. Both methods rely on YearMonth, FiscalYear, PrefectureCode and
' InsurerNumber being set on the class first. Option Strict Off lets the Object-typed reader
' fields be added, subtracted and converted to Decimal without casts.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousin月年
    Public Category As Integer

    ''' <summary>
    ''' Returns True once every matching DIV 1 row has been updated, including when none match. A
    ''' failure is never returned as False; it is rethrown wrapped in an exception whose message
    ''' starts with the method name.
    ''' </summary>
    Public Function 高介合算一更() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim rt As Boolean = False
        Dim SQL As String = ""
        Try
            ' Only DIV 1 rows are selected, and they are the only rows this method rewrites. PKSEQ
            ' is carried along so the later UPDATE can target each row exactly.
            SQL = "select "
            SQL &= " tb1.PKSEQ as tb1_PKSEQ"
            SQL &= ",tb1.T11 as tb1_T11"
            SQL &= ",tb1.TUKI as tb1_TUKI"
            SQL &= ",tb1.TCD as tb1_TCD"
            SQL &= ",tb1.HCD as tb1_HCD"
            SQL &= ",tb1.T12 as tb1_T12"
            SQL &= ",tb1.T13 as tb1_T13"
            SQL &= ",tb1.T14 as tb1_T14"
            SQL &= ",tb1.T15 as tb1_T15"
            SQL &= ",tb1.T16 as tb1_T16"
            SQL &= ",tb1.T17 as tb1_T17"
            SQL &= ",tb1.CHK01 as tb1_CHK01"
            SQL &= ",tb1.CHK02 as tb1_CHK02"

            SQL &= ",tb1.T151 as tb1_T151"
            SQL &= ",tb1.T152 as tb1_T152"
            SQL &= ",tb1.T112 as tb1_T112"
            SQL &= ",tb1.T122 as tb1_T122"
            SQL &= ",tb1.T132 as tb1_T132"
            SQL &= ",tb1.T142 as tb1_T142"
            SQL &= ",tb1.T153 as tb1_T153"
            SQL &= ",tb1.T113 as tb1_T113"
            SQL &= ",tb1.T123 as tb1_T123"
            SQL &= ",tb1.T133 as tb1_T133"
            SQL &= ",tb1.T143 as tb1_T143"
            SQL &= ",tb1.T154 as tb1_T154"
            SQL &= ",tb1.T114 as tb1_T114"
            SQL &= ",tb1.T124 as tb1_T124"
            SQL &= ",tb1.T134 as tb1_T134"
            SQL &= ",tb1.T144 as tb1_T144"
            SQL &= ",tb1.T155 as tb1_T155"
            SQL &= ",tb1.T115 as tb1_T115"
            SQL &= ",tb1.T125 as tb1_T125"
            SQL &= ",tb1.T135 as tb1_T135"
            SQL &= ",tb1.T145 as tb1_T145"
            SQL &= ",tb1.T156 as tb1_T156"
            SQL &= ",tb1.T116 as tb1_T116"
            SQL &= ",tb1.T126 as tb1_T126"
            SQL &= ",tb1.T136 as tb1_T136"
            SQL &= ",tb1.T146 as tb1_T146"
            SQL &= ",tb1.T157 as tb1_T157"
            SQL &= ",tb1.T117 as tb1_T117"
            SQL &= ",tb1.T127 as tb1_T127"
            SQL &= ",tb1.T137 as tb1_T137"
            SQL &= ",tb1.T147 as tb1_T147"
            SQL &= ",tb1.CHK29 as tb1_CHK29"
            SQL &= ",tb1.CHK30 as tb1_CHK30"
            SQL &= " from 高介合算 as tb1"
            ' Values are concatenated straight into the SQL, so YearMonth is quoted as text while
            ' PrefectureCode and InsurerNumber go in as bare numbers.
            SQL &= " where tb1.TUKI = '" & YearMonth & "'" &
                " and tb1.TCD = " & PrefectureCode.ToString &
                " and tb1.HCD = " & InsurerNumber.ToString &
                " and tb1.DIV = 1"
            SQL &= ";"
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows Then
                ' The TUKI, TCD and HCD of the current DIV 1 row drive every Refer2 lookup below,
                ' so the companion DIV 0 and DIV 2–4 rows always come from the same month,
                ' prefecture and insurer.
                Do Until dr.Read = False
                    'After.T12 前回
                    Dim dblBeforeT12 = Refer2("高介合算", "T12",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV = 0", "")
                    'After.T13 前回
                    Dim dblBeforeT13 = Refer2("高介合算", "T13",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV = 0", "")
                    'After.T14 前回
                    Dim dblBeforeT14 = Refer2("高介合算", "T14",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV = 0", "")
                    'After.T15 前回
                    Dim dblBeforeT15 = Refer2("高介合算", "T15",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV = 0", "")
                    'After.T16 前回
                    Dim dblBeforeT16 = Refer2("高介合算", "T16",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV = 0", "")
                    'After.T17 前回
                    Dim dblBeforeT17 = Refer2("高介合算", "T17",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV = 0", "")
                    'After.T12 Before
                    Dim dblAfterT12 = Refer2("高介合算", "sum(T12)",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV >= 2 And DIV <= 4", "")
                    'After.T13 Before
                    Dim dblAfterT13 = Refer2("高介合算", "sum(T13)",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV >= 2 And DIV <= 4", "")
                    'After.T14 Before
                    Dim dblAfterT14 = Refer2("高介合算", "sum(T14)",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV >= 2 And DIV <= 4", "")
                    'After.T15 Before
                    Dim dblAfterT15 = Refer2("高介合算", "sum(T15)",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV >= 2 And DIV <= 4", "")
                    'After.T16 Before
                    Dim dblAfterT16 = Refer2("高介合算", "sum(T16)",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV >= 2 And DIV <= 4", "")
                    'After.T17 Before
                    Dim dblAfterT17 = Refer2("高介合算", "sum(T17)",
                        "TUKI = '" & dr("tb1_TUKI") & "'" &
                        " And TCD = " & dr("tb1_TCD") &
                        " And HCD = " & dr("tb1_HCD") &
                        " And DIV >= 2 And DIV <= 4", "")
                    ' Each _A value is the DIV 0 figure minus the DIV 2–4 total for the same
                    ' column. For example, a DIV 0 T12 of 1000 and DIV 2, 3 and 4 T12 values of
                    ' 100, 150 and 50 give 1000 - 300 = 700.
                    Dim dblBeforeT12_A As Decimal = dblBeforeT12 - dblAfterT12
                    Dim dblBeforeT13_A As Decimal = dblBeforeT13 - dblAfterT13
                    Dim dblBeforeT14_A As Decimal = dblBeforeT14 - dblAfterT14
                    Dim dblBeforeT15_A As Decimal = dblBeforeT15 - dblAfterT15
                    Dim dblBeforeT16_A As Decimal = dblBeforeT16 - dblAfterT16
                    Dim dblBeforeT17_A As Decimal = dblBeforeT17 - dblAfterT17
                    ' Each second-block total adds the matching _A value to four columns of the
                    ' DIV 1 row itself. T15_1_A uses T112, T122, T132 and T142, and the pattern
                    ' continues up to T15_6_A with T117 to T147. With dblBeforeT12_A at 700 and
                    ' those four columns at 10, 20, 30 and 40, T15_1_A is 800.
                    Dim dblBeforeT15_1_A As Decimal = dblBeforeT12_A + dr("tb1_T112") + dr("tb1_T122") + dr("tb1_T132") + dr("tb1_T142")
                    Dim dblBeforeT15_2_A As Decimal = dblBeforeT13_A + dr("tb1_T113") + dr("tb1_T123") + dr("tb1_T133") + dr("tb1_T143")
                    Dim dblBeforeT15_3_A As Decimal = dblBeforeT14_A + dr("tb1_T114") + dr("tb1_T124") + dr("tb1_T134") + dr("tb1_T144")
                    Dim dblBeforeT15_4_A As Decimal = dblBeforeT15_A + dr("tb1_T115") + dr("tb1_T125") + dr("tb1_T135") + dr("tb1_T145")
                    Dim dblBeforeT15_5_A As Decimal = dblBeforeT16_A + dr("tb1_T116") + dr("tb1_T126") + dr("tb1_T136") + dr("tb1_T146")
                    Dim dblBeforeT15_6_A As Decimal = dblBeforeT17_A + dr("tb1_T117") + dr("tb1_T127") + dr("tb1_T137") + dr("tb1_T147")
                    ' The UPDATE overwrites T11 to T17 and T151 to T157 but never T112 to T147.
                    ' The row's own T12 to T17 are also not read back, so a rerun yields the same
                    ' values as long as the DIV 0 and DIV 2–4 rows are unchanged.
                    SQL = "UPDATE 高介合算 SET "
                    ' T11 is the first _A value minus the second. With T12 at 700 and T13 at 400,
                    ' T11 becomes 300.
                    SQL &= " T11 =  " & dblBeforeT12_A - dblBeforeT13_A    '(5)分娩費等差額 = (1)保険者負担額 - (3)分娩費等の額
                    SQL &= ",T12 =  " & dblBeforeT12_A    '(1)保険者負担額 = 前回（平成29年1月分）契約（介護）-D7ｸで自保険者が（１）に計上した額		特退.T112
                    SQL &= ",T13 =  " & dblBeforeT13_A    '(3)分娩費等の額           = 前回（平成29年1月分）契約（介護）-D9ｸで自保険者が（３）に計上した額		特退.T113
                    SQL &= ",T14 =  " & dblBeforeT14_A    '(10)上記のうち国の負担額 = 前回（平成29年1月分）契約（介護）-D8ｸで自保険者が（２）に計上した額		特退.T114
                    SQL &= ",T15 =  " & dblBeforeT15_A    '(11)上記のうち都道府県の負担額	= 前回（平成29年1月分）契約（介護）-D8ｸで自保険者が（２）に計上した額		特退.T115
                    SQL &= ",T16 =  " & dblBeforeT16_A    '(12)上記のうち市町村（国保組合）の負担 = 前回（平成29年1月分）契約（介護）-D8ｸで自保険者が（２）に計上した額	特退.T116
                    SQL &= ",T17 =  " & dblBeforeT17_A    '(13)上記のうちその他団体の負担額 = 前回（平成29年1月分）契約（介護）-D8ｸで自保険者が（２）に計上した額		特退.T117
                    ' CHK01 and CHK02 hold a cross mark when the figures do not balance and an
                    ' empty string when they do. CHK01 compares the T12 result with the T14 result
                    ' minus the T15 result. For example, 700 - (900 - 200) = 0, so no mark is
                    ' written.
                    SQL &= ",CHK01 =  '" & If(dblBeforeT12_A - (dblBeforeT14_A - dblBeforeT15_A) <> 0, "×", "") & "'"
                    SQL &= ",CHK02 =  '" & If(dblBeforeT13_A - (dblBeforeT16_A - dblBeforeT17_A) <> 0, "×", "") & "'"
                    ' T151 mirrors T11 for the second block: the first total minus the second.
                    ' With T15_1_A at 800 and T15_2_A at 450, T151 is 350.
                    SQL &= ",T151 =  " & dblBeforeT15_1_A - dblBeforeT15_2_A    '手帳控除額 = 前回（平成29年1月分）契約（介護）-D1ｸで自保険者が（１）に計上した額		特退.T115
                    SQL &= ",T152 =  " & dblBeforeT15_1_A    '(18)被扶養者数×5,660 = 前回（平成29年1月分）契約（介護）-D2ｸで自保険者が（１）に計上した額		特退.T115
                    SQL &= ",T153 =  " & dblBeforeT15_2_A    '(19)10割給付額            = 前回（平成29年1月分）契約（介護）-D3ｸで自保険者が（３）に計上した額		特退.T123
                    SQL &= ",T154 =  " & dblBeforeT15_3_A    '(20)上記のうち国の負担額  = 前回（平成29年1月分）契約（介護）-D3ｸで自保険者が（２）に計上した額		特退.T124
                    SQL &= ",T155 =  " & dblBeforeT15_4_A    '(21)上記のうち都道府県の負担額 = 前回（平成29年1月分）契約（介護）-D3ｸで自保険者が（１）に計上した額		特退.T125
                    SQL &= ",T156 =  " & dblBeforeT15_5_A    '(22)上記のうち市町村（国保組合）の負担額 = 前回（平成29年1月分）契約（介護）-D3ｸで自保険者が（２）に計上した額		特退.T126
                    SQL &= ",T157 =  " & dblBeforeT15_6_A    '(23)上記のうちその他団体の負担額 = 前回（平成29年1月分）契約（介護）-D3ｸで自保険者が（２）に計上した額		特退.T127
                    ' CHK29 and CHK30 repeat the CHK01 and CHK02 balance tests on the second-block
                    ' totals, T15_1_A to T15_6_A.
                    SQL &= ",CHK29 =  '" & If(dblBeforeT15_1_A - (dblBeforeT15_3_A - dblBeforeT15_4_A) <> 0, "×", "") & "'"
                    SQL &= ",CHK30 =  '" & If(dblBeforeT15_2_A - (dblBeforeT15_5_A - dblBeforeT15_6_A) <> 0, "×", "") & "'"
                    ' PKSEQ from the selected row restricts the update to that single DIV 1 row.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                Loop
            End If
            rt = True
        Catch ex As Exception
            Throw New Exception("高介合算一更 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or an exception escapes from the
            ' Try block.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return rt
    End Function
    ''' <summary>
    ''' O.退職振替前
    ''' <para>選択された保険者のデータを保存する（削除は月毎に行う）</para>
    ''' </summary>
    Public Function 退職振替前(gikbn1 As Integer, gDIV As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim rt As Boolean = False
        Dim SQL As String = ""
        Try
            SQL = "select "
            SQL &= " tb1.TCD as tb1_TCD"
            SQL &= ",tb1.HCD as tb1_HCD"
            SQL &= " from 保険者マスタ as tb1"
            ' The insurer master supplies TCD and HCD. The NOT EXISTS clause drops the row when
            ' 退職振替 already has an entry for this fiscal year, TCD, HCD, KBN and DIV, which leaves
            ' the reader empty and skips the insert.
            SQL &= " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
            SQL &= " and NOT EXISTS(select NENDO from 退職振替 " &
                "where NENDO = '" & FiscalYear & "'" &
                " and TCD = tb1.TCD" &
                " and HCD = tb1.HCD" &
                " and KBN = " & gikbn1 &
                " and DIV = " & gDIV &
                ")"
            SQL &= ";"
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows Then
                ' One 退職振替 row is inserted for each master row that passed the NOT EXISTS filter.
                Do Until dr.Read = False
                    SQL = "insert into 退職振替("
                    SQL &= "  NENDO"
                    SQL &= " ,TCD"
                    SQL &= " ,HCD"
                    SQL &= " ,KBN"
                    SQL &= " ,DIV"
                    SQL &= " ,SEL"
                    SQL &= " ,CDATE"
                    SQL &= ")"
                    SQL &= " values("
                    SQL &= " '" & FiscalYear & "'"
                    SQL &= "," & dr("tb1_TCD")
                    SQL &= "," & dr("tb1_HCD")
                    SQL &= "," & gikbn1
                    SQL &= "," & gDIV
                    ' New rows always start with SEL set to 0. CDATE is stored as today's date in
                    ' yyyy/MM/dd text form.
                    SQL &= "," & 0
                    SQL &= ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    SQL &= ");"
                    _database.ExecuteSql(SQL)
                Loop
            End If
            ' True is returned both when a row was inserted and when the existence check found one
            ' already present.
            rt = True
        Catch ex As Exception
            Throw New Exception("退職振替前 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return rt
    End Function

End Class
