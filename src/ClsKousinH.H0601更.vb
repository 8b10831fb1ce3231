' Recomputes derived per-person amounts in HENY071 for one fiscal year and prefecture: it selects
' the matching rows, derives each output column from that row's own input columns, and writes them
' back with one UPDATE per row keyed on PKSEQ. gikbn1 chooses the insurer scope, and only HCD
' values from 300 to 887 are touched. The reader from _database.ExecuteSql2 stays open while each
' row's UPDATE goes through _database.ExecuteSql. None of the columns read are among those
' written, so a second run on unchanged inputs writes the same values. Failures are rethrown with
' the method name prefixed, and the reader is disposed whenever it was obtained.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousinH

#Region "H06データ更新"
    ''' <summary>
    ''' H06データ更新
    ''' </summary>
    Public Function H0601更(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 or the cast throws.
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after the loop finishes; any exception is rethrown, so callers see
        ' either True or an exception, and True also when no rows match.
        Dim R_flg As Boolean = False

        ' Every column gets a tb1_ alias and the loop reads values back by these alias names, so
        ' renaming an alias here requires changing the matching dr(...) lookup.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H0011 as tb1_H0011"
        sql += ",tb1.H0012 as tb1_H0012"
        sql += ",tb1.H0013 as tb1_H0013"
        sql += ",tb1.H0021 as tb1_H0021"
        sql += ",tb1.H0031 as tb1_H0031"
        sql += ",tb1.H0032 as tb1_H0032"
        sql += ",tb1.H0033 as tb1_H0033"
        sql += ",tb1.H0041 as tb1_H0041"
        sql += ",tb1.H0043 as tb1_H0043"
        sql += ",tb1.H0051 as tb1_H0051"
        sql += ",tb1.H0052 as tb1_H0052"
        sql += ",tb1.H0053 as tb1_H0053"
        sql += ",tb1.H0061 as tb1_H0061"
        sql += ",tb1.H0071 as tb1_H0071"
        sql += ",tb1.H0073 as tb1_H0073"
        sql += ",tb1.H0074 as tb1_H0074"
        sql += ",tb1.H0081_A as tb1_H0081_A"
        sql += ",tb1.H0092 as tb1_H0092"
        sql += ",tb1.H0102 as tb1_H0102"
        sql += ",tb1.H0112 as tb1_H0112"
        sql += ",tb1.H0122 as tb1_H0122"
        sql += ",tb1.H0134 as tb1_H0134"
        sql += ",tb1.H0144 as tb1_H0144"
        sql += ",tb1.H0154 as tb1_H0154"
        sql += ",tb1.H0164 as tb1_H0164"
        sql += ",tb1.H0174 as tb1_H0174"
        sql += ",tb1.H0184 as tb1_H0184"
        sql += ",tb1.H0192 as tb1_H0192"
        sql += ",tb1.H0202 as tb1_H0202"
        sql += ",tb1.H0212 as tb1_H0212"
        sql += ",tb1.H0222 as tb1_H0222"
        sql += ",tb1.H0234 as tb1_H0234"
        sql += ",tb1.H0244 as tb1_H0244"
        sql += ",tb1.H0254 as tb1_H0254"
        sql += ",tb1.H0264 as tb1_H0264"
        sql += ",tb1.H0274 as tb1_H0274"
        sql += ",tb1.H0284 as tb1_H0284"
        sql += ",tb1.H0291 as tb1_H0291"
        sql += ",tb1.H0292 as tb1_H0292"
        sql += ",tb1.H0293 as tb1_H0293"
        sql += ",tb1.H0301 as tb1_H0301"
        sql += ",tb1.H0311 as tb1_H0311"
        sql += ",tb1.H0313 as tb1_H0313"
        sql += ",tb1.H0314 as tb1_H0314"
        sql += ",tb1.H0321 as tb1_H0321"
        sql += ",tb1.H0331 as tb1_H0331"
        sql += ",tb1.H0332 as tb1_H0332"
        sql += ",tb1.H0333 as tb1_H0333"
        sql += ",tb1.H0334 as tb1_H0334"
        sql += ",tb1.H0341 as tb1_H0341"
        sql += ",tb1.H0342 as tb1_H0342"
        sql += ",tb1.H0343 as tb1_H0343"
        sql += ",tb1.H0344 as tb1_H0344"
        sql += ",tb1.H0351 as tb1_H0351"
        sql += ",tb1.H0352 as tb1_H0352"
        sql += ",tb1.H0353 as tb1_H0353"
        sql += ",tb1.H0354 as tb1_H0354"
        sql += ",tb1.H0372 as tb1_H0372"
        sql += ",tb1.H0382 as tb1_H0382"
        sql += " from HENY071 as tb1"
        ' FiscalYear is embedded as a quoted string literal, while PrefectureNumber and
        ' InsurerNumber below are embedded as bare numbers.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql += " and  ("
        ' With gikbn1 = 0 only rows whose HCD equals InsurerNumber match; with 1 every HCD whose
        ' 保険者マスタ row for the same TCD has SEL = 1 matches; any other value matches nothing,
        ' leaving the table unchanged while still returning True.
        sql += "(tb1.HCD =  " & InsurerNumber.ToString & " and   " & gikbn1.ToString & " = 0) or ( "
        sql += "(select SEL from 保険者マスタ where  "
        sql += "TCD = tb1.TCD "
        sql += " and  HCD = tb1.HCD)  = 1 "
        sql += " and   " & gikbn1.ToString & "= 1))"
        ' Applied on top of either scope and inclusive at both ends, so an InsurerNumber outside
        ' 300 to 887 selects nothing even with gikbn1 = 0.
        sql += "  and  tb1.HCD between 300 and 887 "  '特定健診以外
        Try

            ' The result must be an OdbcDataReader; any other type makes CType throw, which the
            ' Catch wraps.
            dr = CType(_database.ExecuteSql2(sql), OdbcDataReader)

            If dr.HasRows Then

                ' Each pass computes one row and issues its UPDATE before reading the next, so an
                ' exception partway through stops the loop after earlier rows' UPDATEs have
                ' already been issued.
                While dr.Read

                    '被扶養人数
                    Dim wH0011 As Decimal = CType(dr("tb1_H0011"), Decimal)

                    '被保険者数
                    Dim wH0012 As Decimal = CType(dr("tb1_H0012"), Decimal)

                    '延月数
                    Dim wH0021 As Decimal = CType(dr("tb1_H0021"), Decimal)

                    '組合運動費
                    Dim wH0032 As Decimal = CType(dr("tb1_H0032"), Decimal)
                    '標準報酬総額(4月まで)
                    Dim wH0051 As Decimal = CType(dr("tb1_H0051"), Decimal)
                    '略　4～6月
                    Dim wH0052 As Decimal = CType(dr("tb1_H0052"), Decimal)
                    '（1準）保険者負担額
                    Dim wH0092 As Decimal = CType(dr("tb1_H0092"), Decimal)
                    '（1標）被扶養者負担額
                    Dim wH0102 As Decimal = CType(dr("tb1_H0102"), Decimal)
                    '（1計）合計額
                    Dim wH0112 As Decimal = CType(dr("tb1_H0112"), Decimal)
                    '（1特準）特定保険者負担額
                    Dim wH0192 As Decimal = CType(dr("tb1_H0192"), Decimal)
                    '（1特標）特定被扶養者負担額
                    Dim wH0202 As Decimal = CType(dr("tb1_H0202"), Decimal)
                    '（1特計）合計額
                    Dim wH0212 As Decimal = CType(dr("tb1_H0212"), Decimal)

                    ' Like the reads above, CType to Decimal throws on a NULL column (DBNull), so
                    ' every input column read here must be non-null for the row to be processed.
                    Dim wH0291 As Decimal = CType(dr("tb1_H0291"), Decimal)    '介護_保険者数
                    Dim wH0292 As Decimal = CType(dr("tb1_H0292"), Decimal)    '介護_標準報酬額算定基礎額総額(11月まで)
                    Dim wH0331 As Decimal = CType(dr("tb1_H0331"), Decimal)    '（2準）月額保険料
                    Dim wH0332 As Decimal = CType(dr("tb1_H0332"), Decimal)    '（2標）月額保険料
                    Dim wH0333 As Decimal = CType(dr("tb1_H0333"), Decimal)    '（2計）月額保険料
                    Dim wH0334 As Decimal = CType(dr("tb1_H0334"), Decimal)    '（2特計）特定保険料
                    Dim wH0372 As Decimal = CType(dr("tb1_H0372"), Decimal)    '現物合計
                    Dim wH0382 As Decimal = CType(dr("tb1_H0382"), Decimal)

                    ' Working values for the current row, all assigned below before the UPDATE
                    ' text is built.
                    Dim xxH0013 As Decimal  '（0標）                            個人_月額保険料
                    Dim xxH0031 As Decimal  '（0被特標）延月数                   個人_延月数
                    Dim xxH0033 As Decimal  '（0特標）組合運動費                 個人_組合運動費
                    Dim xxH0041 As Decimal  '（0被）被扶養者率_一般              個人_被扶養者率
                    Dim xxH0043 As Decimal  '（0特）被扶養者率_特定              個人_被扶養者率_特定
                    Dim xxH0053 As Decimal  '（0特準）月額特定保険料             個人_月額特定保険料
                    Dim xxH0061 As Decimal  '（0被準）標準報酬総額(4月まで)      個人_標準報酬額(3月まで)
                    Dim xxH0071 As Decimal  '（0被標）標準報酬月額(4月まで)      個人_標準報酬額算定基礎額(3月まで)
                    Dim xxH0081_A As Decimal  '（0被標）標準報酬月額(月次)        個人_標準報酬月額(月次)
                    Dim xxH0122 As Decimal  '（0標）被扶養者負担額               個人_被扶養者負担額
                    Dim xxH0134 As Decimal  '（0準）保険者負担額                 個人_保険者負担額
                    Dim xxH0144 As Decimal  '（0被）被扶養者負担額               個人_被扶養者負担額
                    Dim xxH0154 As Decimal  '（0被準）計                         個人_計
                    Dim xxH0164 As Decimal  '（0被標）計                         個人_計
                    Dim xxH0174 As Decimal  '（0計）計                           個人_計
                    Dim xxH0222 As Decimal  '（0）標準報酬総額(4月まで)          個人_標準報酬額(3月まで)
                    Dim xxH0234 As Decimal  '（0特準）標準報酬月額               個人_標準報酬額算定基礎額(3月まで)
                    Dim xxH0244 As Decimal  '（0準）保険者負担額                 個人_保険者負担額
                    Dim xxH0254 As Decimal  '（0被特）被扶養者負担額             個人_被扶養者負担額
                    Dim xxH0264 As Decimal  '（0被特準）計                       個人_計
                    Dim xxH0274 As Decimal  '（0被特標）計                       個人_計
                    Dim xxH0293 As Decimal  '（0標）保険者負担額                 個人_保険者負担額
                    Dim xxH0301 As Decimal  '（0標）標準報酬総額(4月まで)          個人_標準報酬額(3月まで)
                    Dim xxH0311 As Decimal  '（0被準）標準報酬月額(4月まで)       個人_標準報酬額算定基礎額(3月まで)
                    Dim xxH0321 As Decimal  '（0標）標準報酬月額(月次)           個人_標準報酬月額(月次)
                    Dim xxH0341 As Decimal  '（Ａ）現物_本人
                    Dim xxH0342 As Decimal  '（Ｂ）現物_被扶養者
                    Dim xxH0343 As Decimal  '（Ｃ）現物_入院時食事
                    Dim xxH0344 As Decimal  '（Ｄ）現物_標準負担額

                    ' Gives 0 when wH0011 is below 8, which keeps the divisor wH0011 / 8 rounded
                    ' down from being 0; otherwise divides wH0012 by it. Example: wH0011 = 16 and
                    ' wH0012 = 1000 give divisor 2 and 500.
                    xxH0013 = _commonHelper.Round(If(wH0011 < 8, 0, wH0012 / _commonHelper.Round(wH0011 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)  '（0標）個人_月額保険料

                    ' Example: wH0011 = 16 and wH0021 = 8 give 24; this sum feeds both xxH0033 and
                    ' the rate xxH0041.
                    xxH0031 = wH0011 + wH0021       '（0被特標）個人_延月数

                    ' Same guarded division as xxH0013 but with 12, so a sum below 12 gives 0.
                    ' Example: xxH0031 = 24 and wH0032 = 600 give divisor 2 and 300.
                    xxH0033 = _commonHelper.Round(If(xxH0031 < 12, 0, wH0032 / _commonHelper.Round(xxH0031 / 12, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN) '（0特標）個人_組合運動費
                    ' *小数点第４位以下四捨五入
                    xxH0041 = _commonHelper.Round(If(wH0011 = 0, 0, xxH0031 / wH0011), 3, enmRoundType.ROUND_DOWN)  '（0被）個人_被扶養者率

                    ' xxH0041 above is xxH0031 / wH0011 kept to 3 decimals with ROUND_DOWN and
                    ' guarded against wH0011 = 0 (24 / 16 gives 1.5); this rate is guarded against
                    ' xxH0013 = 0, so it becomes 0 whenever xxH0013 was forced to 0 (300 / 500
                    ' gives 0.6).
                    xxH0043 = _commonHelper.Round(If(xxH0013 = 0, 0, xxH0033 / xxH0013), 3, enmRoundType.ROUND_DOWN)    '（0特）個人_被扶養者率（特定）

                    ' Same guarded division as xxH0013, applied to wH0051 and wH0052.
                    xxH0053 = _commonHelper.Round(If(wH0051 < 8, 0, wH0052 / _commonHelper.Round(wH0051 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)     '（0特準）個人_月額特定保険料

                    ' Both products are rounded to whole numbers: xxH0061 scales wH0051 by the
                    ' rate xxH0041 (1.5 × 1200 gives 1800), and xxH0071 scales xxH0053 by xxH0043.
                    xxH0061 = _commonHelper.Round(xxH0041 * wH0051, 0, enmRoundType.ROUND_DOWN)         '（0被準）個人_標準報酬額(3月まで)
                    xxH0071 = _commonHelper.Round(xxH0043 * xxH0053, 0, enmRoundType.ROUND_DOWN)         '（0被標）個人_標準報酬額算定基礎額(3月まで)

                    ' Monthly figure from xxH0061 (1800 / 12 gives 150); the UPDATE recomputes the
                    ' same expression for H0081_A.
                    xxH0081_A = _commonHelper.Round(xxH0061 / 12, 0, enmRoundType.ROUND_DOWN)   '（0被標）個人_標準報酬月額(月次)

                    ' Equivalent to the larger of a = (wH0372 − wH0092) / 6 and b = (wH0102 −
                    ' wH0092) / 7, each rounded, then floored at 0, so two negative differences
                    ' give 0. Example: wH0372 = 1300, wH0092 = 100 and wH0102 = 800 give a = 200,
                    ' b = 100, result 200.
                    xxH0122 = _commonHelper.Round(If(_commonHelper.Round((wH0372 - wH0092) / 6, 0, enmRoundType.ROUND_DOWN) > _commonHelper.Round((wH0102 - wH0092) / 7, 0, enmRoundType.ROUND_DOWN), If(_commonHelper.Round((wH0372 - wH0092) / 6, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((wH0372 - wH0092) / 6, 0, enmRoundType.ROUND_DOWN), 0), If(_commonHelper.Round((wH0102 - wH0092) / 7, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((wH0102 - wH0092) / 7, 0, enmRoundType.ROUND_DOWN), 0)), 0, enmRoundType.ROUND_DOWN)
                    ' Floored at 0 before serving as the base of the chain below.
                    xxH0134 = If((wH0102 + xxH0122) < 0, 0, wH0102 + xxH0122)
                    ' Each step adds xxH0122 to the previous one, so these three are the base plus
                    ' one, two and three steps. Example: base 800 + 200 = 1000, then 1200, 1400
                    ' and 1600.
                    xxH0144 = xxH0134 + xxH0122
                    xxH0154 = xxH0144 + xxH0122
                    xxH0164 = xxH0154 + xxH0122
                    ' Sum of the four chain values, which equals 4 × xxH0134 + 6 × xxH0122: 1000 +
                    ' 1200 + 1400 + 1600 = 5200.
                    xxH0174 = xxH0134 + xxH0144 + xxH0154 + xxH0164

                    ' Same max-of-two-rounded-differences rule as xxH0122, using wH0382, wH0192
                    ' and wH0202; the chain that follows mirrors the one above.
                    xxH0222 = _commonHelper.Round(If(_commonHelper.Round((wH0382 - wH0192) / 6, 0, enmRoundType.ROUND_DOWN) > _commonHelper.Round((wH0202 - wH0192) / 7, 0, enmRoundType.ROUND_DOWN), If(_commonHelper.Round((wH0382 - wH0192) / 6, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((wH0382 - wH0192) / 6, 0, enmRoundType.ROUND_DOWN), 0), If(_commonHelper.Round((wH0202 - wH0192) / 7, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((wH0202 - wH0192) / 7, 0, enmRoundType.ROUND_DOWN), 0)), 0, enmRoundType.ROUND_DOWN)
                    xxH0234 = If((wH0202 + xxH0222) < 0, 0, wH0202 + xxH0222)
                    xxH0244 = xxH0234 + xxH0222
                    xxH0254 = xxH0244 + xxH0222
                    xxH0264 = xxH0254 + xxH0222
                    xxH0274 = xxH0234 + xxH0244 + xxH0254 + xxH0264   '（0被特標）個人_計

                    ' Same guarded division as xxH0013 on wH0291 and wH0292, giving 0 below 8.
                    xxH0293 = _commonHelper.Round(If(wH0291 < 8, 0, wH0292 / _commonHelper.Round(wH0291 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)     '（0標）個人_保険者負担額

                    ' Mirrors xxH0061, xxH0071 and xxH0081_A but scales wH0291, reusing the rates
                    ' xxH0041 and xxH0043, so those must already be assigned.
                    xxH0301 = _commonHelper.Round(xxH0041 * wH0291, 0, enmRoundType.ROUND_DOWN)         '（0標）個人_標準報酬額(3月まで)
                    xxH0311 = _commonHelper.Round(xxH0043 * xxH0293, 0, enmRoundType.ROUND_DOWN)       '（0被準）個人_標準報酬額算定基礎額(3月まで)
                    xxH0321 = _commonHelper.Round(xxH0301 / 12, 0, enmRoundType.ROUND_DOWN)              '（0標）個人_標準報酬月額(月次)

                    ' Half of each monthly amount (× 4 / 8), rounded; wH0331 = 1000 gives 500.
                    ' H0351 to H0354 below add these halves back onto the originals.
                    xxH0341 = _commonHelper.Round(wH0331 * 4 / 8, 0, enmRoundType.ROUND_DOWN)      '（Ａ）現物_本人
                    xxH0342 = _commonHelper.Round(wH0332 * 4 / 8, 0, enmRoundType.ROUND_DOWN)      '（Ｂ）現物_被扶養者
                    xxH0343 = _commonHelper.Round(wH0333 * 4 / 8, 0, enmRoundType.ROUND_DOWN)      '（Ｃ）現物_入院時食事
                    xxH0344 = _commonHelper.Round(wH0334 * 4 / 8, 0, enmRoundType.ROUND_DOWN)     '（Ｄ）現物_標準負担額

                    ' One UPDATE per row, built as text with the computed values concatenated
                    ' directly; many values pass through Round again with the same settings they
                    ' already had.
                    sql = "UPDATE HENY071 SET "
                    sql += " H0013 =  " & _commonHelper.Round(xxH0013, 0, enmRoundType.ROUND_DOWN)   '（0標）                              個人_月額保険料
                    sql += ",H0031 =  " & xxH0031   '（0被特標）延月数                   個人_延月数
                    sql += ",H0033 =  " & _commonHelper.Round(xxH0033, 0, enmRoundType.ROUND_DOWN)   '（0特標）組合運動費                 個人_組合運動費
                    sql += ",H0041 =  " & _commonHelper.Round(xxH0041, 3, enmRoundType.ROUND_DOWN)   '（0被）被扶養者率_一般              個人_被扶養者率
                    sql += ",H0043 =  " & _commonHelper.Round(xxH0043, 3, enmRoundType.ROUND_DOWN)   '（0特）被扶養者率_特定              個人_被扶養者率_特定
                    sql += ",H0053 =  " & _commonHelper.Round(xxH0053, 0, enmRoundType.ROUND_DOWN)   '（0特準）月額特定保険料             個人_月額特定保険料
                    ' Column and variable names do not line up one-to-one here: H0061 gets the
                    ' difference xxH0061 − wH0051 (1800 − 1200 = 600), H0071 gets xxH0061 itself,
                    ' and H0073 gets xxH0071.
                    sql += ",H0061 =  " & (xxH0061 - wH0051)     '（0被準）標準報酬総額(4月まで)      個人_標準報酬額(3月まで)
                    sql += ",H0071 =  " & _commonHelper.Round(xxH0061, 0, enmRoundType.ROUND_DOWN)   '（0被標）標準報酬月額(4月まで)      個人_標準報酬額算定基礎額(3月まで)
                    sql += ",H0073 =  " & _commonHelper.Round(xxH0071, 0, enmRoundType.ROUND_DOWN)   '（0被準）保険者負担額               個人_保険者負担額
                    ' Product of two already-rounded values, rounded once more.
                    sql += ",H0074 =  " & _commonHelper.Round(xxH0071 * xxH0081_A, 0, enmRoundType.ROUND_DOWN)   '（0被保）被保険者負担額             個人_被保険者負担額
                    sql += ",H0081_A =  " & _commonHelper.Round(xxH0061 / 12, 0, enmRoundType.ROUND_DOWN)  '（0被標）標準報酬月額(月次)        個人_標準報酬月額(月次)

                    sql += ",H0122 =  " & _commonHelper.Round(xxH0122, 0, enmRoundType.ROUND_DOWN)  '（0標）被扶養者負担額               個人_被扶養者負担額

                    sql += ",H0134 =  " & xxH0134   '（0準）保険者負担額                 個人_保険者負担額
                    sql += ",H0144 =  " & xxH0144   '（0被）被扶養者負担額               個人_被扶養者負担額
                    sql += ",H0154 =  " & xxH0154   '（0被準）計                         個人_計
                    sql += ",H0164 =  " & xxH0164   '（0被標）計                         個人_計
                    sql += ",H0174 =  " & xxH0174   '（0計）計                           個人_計
                    ' Adds the read total wH0112 to the chain total and floors at 0: wH0112 = 300
                    ' with 5200 gives 5500.
                    sql += ",H0184 =  " & If((wH0112 + xxH0174) < 0, 0, wH0112 + xxH0174)    '（0特）合計（1.2）                  個人_合計

                    sql += ",H0222 =  " & _commonHelper.Round(xxH0222, 0, enmRoundType.ROUND_DOWN)   '（0）標準報酬総額(4月まで)          個人_標準報酬額(3月まで)
                    sql += ",H0234 =  " & xxH0234   '（0特準）標準報酬月額               個人_標準報酬額算定基礎額(3月まで)
                    sql += ",H0244 =  " & xxH0244   '（0準）保険者負担額                 個人_保険者負担額
                    sql += ",H0254 =  " & xxH0254   '（0被特）被扶養者負担額             個人_被扶養者負担額
                    sql += ",H0264 =  " & xxH0264   '（0被特準）計                       個人_計
                    sql += ",H0274 =  " & xxH0274   '（0被特標）計                       個人_計
                    ' Same floor-at-0 total for the second chain, using wH0212 and xxH0274.
                    sql += ",H0284 =  " & If((wH0212 + xxH0274) < 0, 0, wH0212 + xxH0274)   '（0）  計                           個人_計

                    sql += ",H0293 =  " & _commonHelper.Round(xxH0293, 0, enmRoundType.ROUND_DOWN)     '（0標）保険者負担額                 個人_保険者負担額
                    ' As with H0061, H0301 stores the difference from the read value wH0291, H0311
                    ' stores xxH0301, and H0313 stores xxH0311.
                    sql += ",H0301 =  " & (xxH0301 - wH0291)  '（0標）標準報酬総額(4月まで)          個人_標準報酬額(3月まで)
                    sql += ",H0311 =  " & _commonHelper.Round(xxH0301, 0, enmRoundType.ROUND_DOWN)      '（0被準）標準報酬月額(4月まで)       個人_標準報酬額算定基礎額(3月まで)
                    sql += ",H0313 =  " & _commonHelper.Round(xxH0311, 0, enmRoundType.ROUND_DOWN)      '（0準）保険者負担額                 個人_保険者負担額
                    ' Product of the two rounded intermediates xxH0311 and xxH0321, in the same
                    ' pattern as H0074.
                    sql += ",H0314 =  " & _commonHelper.Round(xxH0311 * xxH0321, 0, enmRoundType.ROUND_DOWN)   '（0被保）被保険者負担額             個人_被保険者負担額
                    sql += ",H0321 =  " & _commonHelper.Round(xxH0321, 0, enmRoundType.ROUND_DOWN)   '（0標）標準報酬月額(月次)           個人_標準報酬月額(月次)
                    sql += ",H0341 =  " & _commonHelper.Round(xxH0341, 0, enmRoundType.ROUND_DOWN)   '（Ａ）現物_本人
                    sql += ",H0342 =  " & _commonHelper.Round(xxH0342, 0, enmRoundType.ROUND_DOWN)   '（Ｂ）現物_被扶養者
                    sql += ",H0343 =  " & _commonHelper.Round(xxH0343, 0, enmRoundType.ROUND_DOWN)   '（Ｃ）現物_入院時食事
                    sql += ",H0344 =  " & _commonHelper.Round(xxH0344, 0, enmRoundType.ROUND_DOWN)   '（Ｄ）現物_標準負担額

                    ' Original amount plus its half: wH0331 = 1000 and xxH0341 = 500 give 1500.
                    sql += ",H0351 =  " & (wH0331 + xxH0341)  '（Ａ）現物_本人
                    sql += ",H0352 =  " & (wH0332 + xxH0342)  '（Ｂ）現物_被扶養者
                    sql += ",H0353 =  " & (wH0333 + xxH0343)  '（Ｃ）現物_入院時食事
                    sql += ",H0354 =  " & (wH0334 + xxH0344)  '（Ｄ）現物_標準負担額

                    ' Targets exactly the row just read, by its own PKSEQ.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Executed inside the read loop while dr remains open on the SELECT.
                    _database.ExecuteSql(sql)

                End While
            End If

            ' Reached when the loop ends normally, including when no rows matched.
            R_flg = True

        Catch ex As Exception
            ' Wraps any failure, whether cast, SQL text or execution, with the method name
            ' prefixed and the original kept as the inner exception.
            Throw New Exception("H0601更 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike; dr is Nothing only when ExecuteSql2 or the cast
            ' failed.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' Only reached without an exception, so the value returned here is True.
        Return R_flg
    End Function
#End Region

End Class
