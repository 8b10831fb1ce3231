' Recalculates JISY08KF731 rows with KBN '7312' for the current fiscal year and prefecture, with
' HCD between 300 and 887. The insurer filter depends on gikbn1. For each row, the code copies
' J0001–J0004 and J0010 from the matching JISY08F31 row, reads a rate from JISY08F31 and a base
' rate from 基礎率, derives amounts, and writes everything back with one UPDATE per row keyed by
' PKSEQ. The updates run while the reader is still open. The function returns True once every row
' has been handled, and any failure is rethrown with the function name prefixed.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI
Imports System.Web
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
#Region "費用額"
    '　過年度分関連の処理
    Public Function J070312F更1(gikbn1 As Integer) As Boolean
        Dim SQL As String
        Dim SQL_sub As String
        Dim dbreader As OdbcDataReader = Nothing
        Dim gReturn As Boolean = False

        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.KBN as tb1_KBN"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0010 as tb1_J0010"
        SQL = SQL & ",tb1.J0011 as tb1_J0011"
        SQL = SQL & ",tb1.J0012 as tb1_J0012"
        SQL = SQL & ",tb1.J0013 as tb1_J0013"
        SQL = SQL & ",tb1.J0014 as tb1_J0014"
        SQL = SQL & ",tb1.J0015 as tb1_J0015"
        SQL = SQL & ",tb1.J0016 as tb1_J0016"
        SQL = SQL & ",tb1.J0017 as tb1_J0017"
        SQL = SQL & ",tb1.J0018 as tb1_J0018"
        SQL = SQL & ",tb1.J0019 as tb1_J0019"
        SQL = SQL & " from JISY08KF731 as tb1"
        SQL = SQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        SQL = SQL & " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 picks the branch. With 0, only InsurerNumber matches. With 1, every HCD whose
        ' 保険者マスタ SEL is 1 matches. Any other value matches neither branch.
        SQL = SQL & "  and " & " (" & "(tb1.HCD =  " & InsurerNumber.ToString & "  and " & "  " & gikbn1.ToString & " = 0)"
        SQL = SQL & " or "
        SQL = SQL & "( "
        SQL = SQL & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)"
        SQL = SQL & "  = 1" & "  and   " & gikbn1.ToString & "= 1" & ")" & ")"
        ' The OR group is already closed, so this HCD range and the KBN filter apply to both
        ' branches.
        SQL = SQL & "  and " & " tb1.HCD between 300" & " and " & "887"
        SQL = SQL & "  and " & " tb1.KBN = '7312' "
        Try
            dbreader = _database.ExecuteSql2(SQL)
            ' With no rows, nothing is updated and the function still returns True.
            If dbreader.HasRows Then
                While dbreader.Read
                    Dim Nendo As Date = dbreader("tb1_NENDO")
                    ' The local names are offset from the columns: locals J0001–J0006 hold columns
                    ' J0011–J0016.
                    Dim J0001 As Decimal = dbreader("tb1_J0011")  '計
                    Dim J0002 As Decimal = dbreader("tb1_J0012")  '委託費
                    Dim J0004 As Decimal = dbreader("tb1_J0014")  '補装具（福祉用具）
                    Dim J0005 As Decimal = dbreader("tb1_J0015")  '療養費(補装具)
                    Dim J0006 As Decimal = dbreader("tb1_J0016")  '療養の給付(同意者診療分)
                    ' The rate comes from the JISY08F31 row with the same NENDO, TCD, HCD and DIV,
                    ' rounded to 4 decimals.
                    Dim J0007 As Decimal = _common.Round(Refer2("JISY08F31", "J0017", "NENDO = '" & dbreader("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dbreader("tb1_TCD") & " And " & "HCD" & " = " & dbreader("tb1_HCD") & " And " & "DIV" & " = " & dbreader("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' Example: J0001=1000, J0004=200, J0007=0.9 gives floor(800×0.9)=720.
                    Dim J0008 As Decimal = _common.Round((J0001 - J0004) * J0007, 0, enmRoundType.ROUND_DOWN)  '療養の給付
                    ' A base of J0001−J0004 equal to zero yields 0 and avoids dividing by zero.
                    ' Otherwise the ratio is (floor(base×7/10)+J0006)/base, rounded to 8 places,
                    ' times J0008, then floored. Example: base 800, J0006 40 gives
                    ' (560+40)/800=0.75, and 0.75×720=540.
                    Dim J0009 As Decimal = If(J0001 - J0004 = 0, 0, _common.Round(_common.Round((_common.Round(((J0001 - J0004) * 7 / 10), 0, enmRoundType.ROUND_DOWN) + J0006) / (J0001 - J0004), 8, enmRoundType.ROUND_OFF) * J0008, 0, enmRoundType.ROUND_DOWN))  '入院時食事療養
                    Dim J0010 As Decimal = _common.Round(J0002 * J0007, 0, enmRoundType.ROUND_DOWN)  '委託費（同意者）
                    '計算した基礎率を取得する
                    Dim meisaiKiso As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & Nendo & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Example: J0008=720 and meisaiKiso=0.1 give floor(504)+floor(72)=576.
                    Dim J0009_2 As Decimal = _common.Round((J0008 * 7 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round((J0008 * meisaiKiso), 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text, so the ranges assume two-character codes. "01"–"09"
                    ' take J0009_2, "10"–"18" take J0009, and anything else takes J0010.
                    Dim J0012 As Decimal = If(dbreader("tb1_DIV") >= "01" And dbreader("tb1_DIV") <= "09", J0009_2, If(dbreader("tb1_DIV") >= "10" And dbreader("tb1_DIV") <= "18", J0009, J0010))

                    SQL_sub = "UPDATE JISY08KF731 SET "
                    ' Each copied value is appended to "" so a missing result becomes an empty
                    ' string, and embedded quotes are doubled before quoting.
                    SQL_sub = SQL_sub & " J0001 = " & " '" & (Refer("JISY08F31", "J0001", "NENDO = '" & dbreader("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dbreader("tb1_TCD") & " And " & "HCD" & " = " & dbreader("tb1_HCD") & " And " & "DIV" & " = " & dbreader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL_sub = SQL_sub & ",J0002 = " & " '" & (Refer("JISY08F31", "J0002", "NENDO = '" & dbreader("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dbreader("tb1_TCD") & " And " & "HCD" & " = " & dbreader("tb1_HCD") & " And " & "DIV" & " = " & dbreader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL_sub = SQL_sub & ",J0003 = " & " '" & (Refer("JISY08F31", "J0003", "NENDO = '" & dbreader("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dbreader("tb1_TCD") & " And " & "HCD" & " = " & dbreader("tb1_HCD") & " And " & "DIV" & " = " & dbreader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL_sub = SQL_sub & ",J0004 = " & " '" & (Refer("JISY08F31", "J0004", "NENDO = '" & dbreader("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dbreader("tb1_TCD") & " And " & "HCD" & " = " & dbreader("tb1_HCD") & " And " & "DIV" & " = " & dbreader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL_sub = SQL_sub & ",J0010 = " & " '" & (Refer("JISY08F31", "J0010", "NENDO = '" & dbreader("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dbreader("tb1_TCD") & " And " & "HCD" & " = " & dbreader("tb1_HCD") & " And " & "DIV" & " = " & dbreader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is built from the values read earlier (columns J0011, J0012, J0014,
                    ' J0015), not from the values copied in this statement.
                    SQL_sub = SQL_sub & ",J0013 =  " & (J0001 - J0002 - J0004 - J0005)
                    SQL_sub = SQL_sub & ",J0017 =  " & (J0007)
                    SQL_sub = SQL_sub & ",J0018 =  " & (J0008)
                    SQL_sub = SQL_sub & ",J0019 =  " & (J0012)
                    ' PKSEQ limits the UPDATE to the row just read.
                    SQL_sub = SQL_sub + (" where PKSEQ = " & dbreader("tb1_PKSEQ") & ";")

                    _database.ExecuteSql(SQL_sub)
                End While
            End If

            gReturn = True
            Exit Try
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("J070312F更1 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an UPDATE
            ' throws.
            If dbreader IsNot Nothing Then
                Call dbreader.Dispose()
            End If
        End Try
        Return (gReturn)
    End Function
#End Region
End Class
