' Recomputes three derived amounts for each selected JISY08KF741 row and writes them back with
' five text columns copied from the matching JISY08F41 row. Rows are chosen by FiscalYear and
' PrefectureNumber. They must also match InsurerNumber when gikbn1 is 0, or belong to insurers
' with SEL = 1 in 保険者マスタ when gikbn1 is 1. Each row's UPDATE runs through _database.ExecuteSql
' while the ExecuteSql2 reader is still open. The method returns True only after the loop
' finishes; any failure is rethrown with the method name prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
  ''' <summary>
  ''' 受診券発行済額計算
  ''' </summary>
  Public Function J070412F更1(ByVal gikbn1 As Integer) As Boolean

    Dim dread As OdbcDataReader = Nothing
    Dim rtn As Boolean = False
    Dim SQL As String

    'レコード取得
    SQL = "select "
    SQL &= " tb1.PKSEQ as tb1_PKSEQ"
    SQL &= ",tb1.NENDO as tb1_NENDO"
    SQL &= ",tb1.TUKI as tb1_TUKI"
    SQL &= ",tb1.TCD as tb1_TCD"
    SQL &= ",tb1.HCD as tb1_HCD"
    SQL &= ",tb1.DIV as tb1_DIV"
    SQL &= ",tb1.KBN as tb1_KBN"
    SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
    SQL &= ",tb1.J0001 as tb1_J0001"
    SQL &= ",tb1.J0002 as tb1_J0002"
    SQL &= ",tb1.J0003 as tb1_J0003"
    SQL &= ",tb1.J0004 as tb1_J0004"
    SQL &= ",tb1.J0010 as tb1_J0010"
    SQL &= ",tb1.J0011 as tb1_J0011"
    SQL &= ",tb1.J0012 as tb1_J0012"
    SQL &= ",tb1.J0013 as tb1_J0013"
    SQL &= ",tb1.J0014 as tb1_J0014"
    SQL &= ",tb1.J0015 as tb1_J0015"
    SQL &= ",tb1.J0016 as tb1_J0016"
    SQL &= ",tb1.J0017 as tb1_J0017"
    SQL &= ",tb1.J0018 as tb1_J0018"
    SQL &= ",tb1.J0019 as tb1_J0019"
    SQL &= " from JISY08KF741 as tb1"
    SQL &= " " & " where tb1.NENDO = " & " '" & FiscalYear & "'"
    SQL &= " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
    ' Only gikbn1 values 0 and 1 can make either branch true, so any other value selects no rows
    ' and still returns True.
    SQL &= " " & " and  " & "(" & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = " & 0 & ")"
    SQL &= " or " & "( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ")" & "  = " & 1 & "  and   " & gikbn1.ToString & "= " & 1 & ")" & ")"
    SQL &= " " & " and  tb1.HCD between 300 and 887"
    SQL &= " " & " and  tb1.KBN = " & "'" & "7412" & "' "
    Try

      dread = _database.ExecuteSql2(SQL)

      Dim dblJ0017 As Decimal
      Dim dblJ0018 As Decimal
      Dim dblJ0019 As Decimal
      Dim dblJ0011 As Decimal
      Dim dblJ0012 As Decimal
      Dim dblJ0014 As Decimal
      Dim dblJ0015 As Decimal
      Dim dblJ0016 As Decimal

      Dim dblX1 As Decimal
      Dim dblX2 As Decimal
      Dim dblX3 As Decimal
      Dim dblX4 As Decimal
      Dim dblX5 As Decimal
      Dim dblX6 As Decimal

      Dim NENDO As DateTime


      If dread.HasRows Then
        Do While dread.Read

          NENDO = dread("tb1_NENDO")

          dblJ0011 = dread("tb1_J0011")
          dblJ0012 = dread("tb1_J0012")
          dblJ0014 = dread("tb1_J0014")
          dblJ0015 = dread("tb1_J0015")
          dblJ0016 = dread("tb1_J0016")


          ' The rate comes from the JISY08F41 row with the same NENDO, TCD, HCD and DIV, and is
          ' rounded to four decimals before use.
          dblX1 = Refer2("JISY08F41", "J0017", "NENDO" & " = " & "'" & dread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dread("tb1_TCD") & " And " & "HCD" & " = " & dread("tb1_HCD") & " And " & "DIV" & " = " & dread("tb1_DIV"), "")
          dblX1 = _common.Round(dblX1, 4, enmRoundType.ROUND_OFF)

          ' Example: J0011 = 1000, J0014 = 200 and rate 0.5 give (1000 - 200) * 0.5 = 400.
          dblX2 = _common.Round((dblJ0011 - dblJ0014) * dblX1, 0, enmRoundType.ROUND_DOWN)


          ' When the difference is zero, this guard avoids dividing by it in the X3 formula.
          If dblJ0011 - dblJ0014 = 0 Then
            dblX3 = 0
          Else
            ' Floor 80% of the difference, add J0016, divide by the difference, round to eight
            ' decimals, multiply by X2 and floor. Example: difference 800, J0016 = 60 and X2 = 400
            ' give (640 + 60) / 800 = 0.875, then 0.875 * 400 = 350.
            dblX3 = _common.Round(_common.Round((_common.Round((dblJ0011 - dblJ0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + dblJ0016) / (dblJ0011 - dblJ0014), 8, enmRoundType.ROUND_OFF) * dblX2, 0, enmRoundType.ROUND_DOWN)
          End If


          dblX4 = _common.Round((dblJ0012 * dblX1), 0, enmRoundType.ROUND_DOWN)

          ' The year text for the 基礎率 lookup comes from CStr of the DateTime read into NENDO.
          dblX5 = _common.Round(Refer2("基礎率", "率", "年度 = '" & CStr(NENDO) & "' " & "And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

          ' Example: X2 = 400 and X5 = 0.1 give floor(320) + floor(40) = 360.
          dblX6 = _common.Round((dblX2 * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round((dblX2 * dblX5), 0, enmRoundType.ROUND_DOWN)

          dblJ0017 = dblX1
          dblJ0018 = dblX2
          ' DIV is compared as a string, so "01" through "09" take X6, "10" through "18" take X3,
          ' and every other value takes X4.
          dblJ0019 = If((dread("tb1_DIV") >= "01") And (dread("tb1_DIV") <= "09"), dblX6, If((dread("tb1_DIV") >= "10") And (dread("tb1_DIV") <= "18"), dblX3, dblX4))

          '更新
          SQL = "UPDATE " & "JISY08KF741" & " SET "
          ' Single quotes in the copied value are doubled so it stays inside the SQL string
          ' literal.
          SQL &= " J0001 = " & " '" & Replace(Refer("JISY08F41", "J0001", "NENDO" & " = " & "'" & dread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dread("tb1_TCD") & " And " & "HCD" & " = " & dread("tb1_HCD") & " And " & "DIV" & " = " & dread("tb1_DIV"), ""), "'", "''") & "'"
          SQL &= ",J0002 = " & " '" & Replace(Refer("JISY08F41", "J0002", "NENDO" & " = " & "'" & dread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dread("tb1_TCD") & " And " & "HCD" & " = " & dread("tb1_HCD") & " And " & "DIV" & " = " & dread("tb1_DIV"), ""), "'", "''") & "'"
          SQL &= ",J0003 = " & " '" & Replace(Refer("JISY08F41", "J0003", "NENDO" & " = " & "'" & dread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dread("tb1_TCD") & " And " & "HCD" & " = " & dread("tb1_HCD") & " And " & "DIV" & " = " & dread("tb1_DIV"), ""), "'", "''") & "'"
          SQL &= ",J0004 = " & " '" & Replace(Refer("JISY08F41", "J0004", "NENDO" & " = " & "'" & dread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dread("tb1_TCD") & " And " & "HCD" & " = " & dread("tb1_HCD") & " And " & "DIV" & " = " & dread("tb1_DIV"), ""), "'", "''") & "'"
          SQL &= ",J0010 = " & " '" & Replace(Refer("JISY08F41", "J0010", "NENDO" & " = " & "'" & dread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dread("tb1_TCD") & " And " & "HCD" & " = " & dread("tb1_HCD") & " And " & "DIV" & " = " & dread("tb1_DIV"), ""), "'", "''") & "'"

          ' J0013 is recomputed from this row's own columns as J0011 - J0012 - J0014 - J0015.
          SQL &= ",J0013 =  " & dblJ0011 - dblJ0012 - dblJ0014 - dblJ0015
          SQL &= ",J0017 =  " & dblJ0017
          SQL &= ",J0018 =  " & dblJ0018
          SQL &= ",J0019 =  " & dblJ0019

          ' Each UPDATE targets exactly the row being read, identified by its PKSEQ.
          SQL += " where PKSEQ = " & dread("tb1_PKSEQ") & ";"
          _database.ExecuteSql(SQL)
        Loop
      End If

      rtn = True

      'データリーダーの後処理
    Catch ex As Exception
      ' The original exception is kept as the inner exception.
      Throw New Exception("J070412F更1 " & ex.Message, ex)
    Finally
      ' The reader is disposed on both success and failure.
      If dread IsNot Nothing Then dread.Dispose()
    End Try

    J070412F更1 = rtn

  End Function
End Class
