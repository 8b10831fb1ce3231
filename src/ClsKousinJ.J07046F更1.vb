' Recomputes derived amounts on JISY08F41B rows for the current fiscal year and prefecture and
' writes them back row by row. The select chooses the rows, and each row's computed values go into
' one UPDATE keyed by PKSEQ. J0017 and five text columns come from the JISY08F41 row with the same
' NENDO, TCD, HCD and DIV. A rate from 基礎率 also feeds the computed columns. Each rounded
' intermediate is formatted with digit grouping and converted back to Decimal, which Option Strict
' Off allows.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '広域内の国保突合集計表更新
    Public Function J07046F更1(gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim rc As Boolean = False
        Dim w As String = ""
        w = "select "
        w &= " tb1.PKSEQ as tb1_PKSEQ"
        w &= ",tb1.NENDO as tb1_NENDO"
        w &= ",tb1.TUKI as tb1_TUKI"
        w &= ",tb1.TCD as tb1_TCD"
        w &= ",tb1.HCD as tb1_HCD"
        w &= ",tb1.DIV as tb1_DIV"
        w &= ",tb1.CHKKEY as tb1_CHKKEY"
        w &= ",tb1.J0001 as tb1_J0001"
        w &= ",tb1.J0002 as tb1_J0002"
        w &= ",tb1.J0003 as tb1_J0003"
        w &= ",tb1.J0004 as tb1_J0004"
        w &= ",tb1.J0010 as tb1_J0010"
        w &= ",tb1.J0011 as tb1_J0011"
        w &= ",tb1.J0012 as tb1_J0012"
        w &= ",tb1.J0013 as tb1_J0013"
        w &= ",tb1.J0014 as tb1_J0014"
        w &= ",tb1.J0015 as tb1_J0015"
        w &= ",tb1.J0016 as tb1_J0016"
        w &= ",tb1.J0017 as tb1_J0017"
        w &= ",tb1.J0018 as tb1_J0018"
        w &= ",tb1.J0019 as tb1_J0019"
        w &= " from JISY08F41B as tb1"
        ' When gikbn1 is 0, only the row for InsurerNumber qualifies. When it is 1, every HCD
        ' whose 保険者マスタ SEL is 1 qualifies. Any other gikbn1 value matches no row. In every case
        ' HCD must lie between 1 and 299.
        w &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " " & "(" & _
        "(tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or (" & _
        " (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)" & _
        ") " & " and " & " tb1.HCD between 001 and 299 "
        Try
            rs = _database.ExecuteSql2(w)

            ' An empty result skips the loop and still returns True.
            If rs.HasRows = True Then
                Do While rs.Read
                    Dim d_nendo As Date = rs("tb1_NENDO")
                    Dim d_j0011 As Decimal = rs("tb1_J0011")
                    Dim d_j0012 As Decimal = rs("tb1_J0012")
                    Dim d_j0014 As Decimal = rs("tb1_J0014")
                    Dim d_j0015 As Decimal = rs("tb1_J0015")
                    Dim d_j0016 As Decimal = rs("tb1_J0016")

                    ' J0017 for this row is read from JISY08F41 by NENDO, TCD, HCD and DIV, rather
                    ' than taken from the selected columns.
                    Dim d_j0017 As Decimal = Refer2("JISY08F41", "J0017", "NENDO = " _
                                                    & "'" & rs("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & rs("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & rs("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & rs("tb1_DIV") _
                                                    , "")
                    ' The rate is the 基礎率 row for the same year with 区分コード 09; it is used only in
                    ' d_j1803.
                    Dim d_r As Decimal = Refer2("基礎率", "率", "年度" _
                                                & " = " & "'" & d_nendo & "'" _
                                                & " And " & "区分コード" & " = " & "09", "")
                    ' The base amount is (J0011 − J0014) × J0017, rounded down. For example,
                    ' J0011=1000, J0014=200 and J0017=1.5 give 800 × 1.5 = 1200.
                    Dim d_k102 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((d_j0011 - d_j0014) * d_j0017, 0, enmRoundType.ROUND_DOWN))
                    ' Eight tenths of the base, rounded down: 1200 gives 960. With a rate of 0.25,
                    ' the next line gives 300, so d_j1804 is 1260.
                    Dim d_j1802 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((d_k102 * 8) / 10, 0, enmRoundType.ROUND_DOWN))
                    Dim d_j1803 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(d_k102 * d_r, 0, enmRoundType.ROUND_DOWN))
                    Dim d_j1804 As Decimal = d_j1802 + d_j1803
                    ' Eight tenths of (J0011 − J0014) plus J0016. With 800 and J0016=60, this is
                    ' 640 + 60 = 700.
                    Dim d_j1805 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(((d_j0011 - d_j0014) * 8 / 10), 0, enmRoundType.ROUND_DOWN) + d_j0016)
                    ' A ratio rounded to 8 decimals: 700 / 800 = 0.875. When J0011 equals J0014,
                    ' the ratio is 0, which avoids dividing by zero.
                    Dim d_j0018 As Decimal = If(d_j0011 - d_j0014 = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(d_j1805 / (d_j0011 - d_j0014), 8, enmRoundType.ROUND_OFF)))
                    ' The ratio applied to the base amount: 0.875 × 1200 = 1050, rounded down. It
                    ' is 0 whenever the ratio is 0.
                    Dim d_j0001 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((d_j0018 * d_k102), 0, enmRoundType.ROUND_DOWN))
                    ' J0012 × J0017, rounded down. It is used for DIV values outside 1–18.
                    Dim d_j00017 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((d_j0012 * d_j0017), 0, enmRoundType.ROUND_DOWN))

                    ' DIV 1–9 stores d_j1804, DIV 10–18 stores d_j0001, and any other DIV,
                    ' including 0, stores d_j00017.
                    Dim d_j0019 As Decimal = If(rs("tb1_DIV") >= 1 And rs("tb1_DIV") <= 9, d_j1804, If(rs("tb1_DIV") >= 10 And rs("tb1_DIV") <= 18, d_j0001, d_j00017))

                    w = "UPDATE JISY08F41B SET "
                    ' J0001–J0004 and J0010 are copied as quoted text from the matching JISY08F41
                    ' row. Single quotes in the text are doubled so the literal stays intact.
                    w &= " J0001 =  " & "'" & (Refer("JISY08F41", "J0001", "NENDO = " _
                                                    & "'" & rs("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & rs("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & rs("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    w &= ",J0002 =  " & "'" & (Refer("JISY08F41", "J0002", "NENDO = " _
                                                    & "'" & rs("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & rs("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & rs("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    w &= ",J0003 =  " & "'" & (Refer("JISY08F41", "J0003", "NENDO = " _
                                                    & "'" & rs("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & rs("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & rs("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    w &= ",J0004 =  " & "'" & (Refer("JISY08F41", "J0004", "NENDO = " _
                                                    & "'" & rs("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & rs("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & rs("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    w &= ",J0010 =  " & "'" & (Refer("JISY08F41", "J0010", "NENDO = " _
                                                    & "'" & rs("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & rs("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & rs("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    ' Subtraction binds tighter than &, so J0013 receives J0011 − J0012 − J0014 −
                    ' J0015 as one number.
                    w &= ",J0013 =  " & d_j0011 - d_j0012 - d_j0014 - d_j0015
                    w &= ",J0017 =  " & d_j0017
                    ' J0018 receives the base amount d_k102, not the ratio d_j0018.
                    w &= ",J0018 =  " & d_k102
                    w &= ",J0019 =  " & d_j0019
                    ' PKSEQ limits the update to the row just read from the reader.
                    w += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(w)
                Loop
            End If

            ' True is the only value returned; every failure leaves the method as an exception.
            rc = True
            Return rc
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07046F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function

End Class
