' Recalculates derived figures for each HENY071 row of one fiscal year and prefecture, then writes
' them back to the same row. H06更 selects the rows for one insurer, or for every insurer flagged
' in 保険者マスタ. For each row it reads about twenty stored inputs and computes working values W1 to
' W30 from them, most rounded down through _commonHelper.Round. It then issues one UPDATE keyed on
' PKSEQ before reading the next row. Me.FiscalYear, Me.PrefectureNumber, Me.InsurerNumber,
' _database and _commonHelper come from the rest of the partial class.
Option Explicit On

Imports System
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 chooses the row scope: 0 means the single insurer in Me.InsurerNumber, and 1 means
    ''' every insurer whose 保険者マスタ.SEL is 1. Any other value matches no rows. When the function
    ''' returns, the result is True; any failure reaches the caller as a wrapped exception instead.
    ''' </summary>
    Public Function H06更(ByVal gikbn1 As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim flag As Boolean = False

        ' More columns are selected than the loop reads; only the aliases read below affect the
        ' update.
        Dim SQL As String = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.H0011 as tb1_H0011"
        SQL &= ",tb1.H0012 as tb1_H0012"
        SQL &= ",tb1.H0013 as tb1_H0013"
        SQL &= ",tb1.H0021 as tb1_H0021"
        SQL &= ",tb1.H0031 as tb1_H0031"
        SQL &= ",tb1.H0032 as tb1_H0032"
        SQL &= ",tb1.H0033 as tb1_H0033"
        SQL &= ",tb1.H0041 as tb1_H0041"
        SQL &= ",tb1.H0043 as tb1_H0043"
        SQL &= ",tb1.H0051 as tb1_H0051"
        SQL &= ",tb1.H0052 as tb1_H0052"
        SQL &= ",tb1.H0053 as tb1_H0053"
        SQL &= ",tb1.H0061 as tb1_H0061"
        SQL &= ",tb1.H0071 as tb1_H0071"
        SQL &= ",tb1.H0073 as tb1_H0073"
        SQL &= ",tb1.H0074 as tb1_H0074"
        SQL &= ",tb1.H0081_A as tb1_H0081_A"
        SQL &= ",tb1.H0092 as tb1_H0092"
        SQL &= ",tb1.H0102 as tb1_H0102"
        SQL &= ",tb1.H0112 as tb1_H0112"
        SQL &= ",tb1.H0122 as tb1_H0122"
        SQL &= ",tb1.H0134 as tb1_H0134"
        SQL &= ",tb1.H0144 as tb1_H0144"
        SQL &= ",tb1.H0154 as tb1_H0154"
        SQL &= ",tb1.H0164 as tb1_H0164"
        SQL &= ",tb1.H0174 as tb1_H0174"
        SQL &= ",tb1.H0184 as tb1_H0184"
        SQL &= ",tb1.H0192 as tb1_H0192"
        SQL &= ",tb1.H0202 as tb1_H0202"
        SQL &= ",tb1.H0212 as tb1_H0212"
        SQL &= ",tb1.H0222 as tb1_H0222"
        SQL &= ",tb1.H0234 as tb1_H0234"
        SQL &= ",tb1.H0244 as tb1_H0244"
        SQL &= ",tb1.H0254 as tb1_H0254"
        SQL &= ",tb1.H0264 as tb1_H0264"
        SQL &= ",tb1.H0274 as tb1_H0274"
        SQL &= ",tb1.H0284 as tb1_H0284"
        SQL &= ",tb1.H0291 as tb1_H0291"
        SQL &= ",tb1.H0292 as tb1_H0292"
        SQL &= ",tb1.H0293 as tb1_H0293"
        SQL &= ",tb1.H0301 as tb1_H0301"
        SQL &= ",tb1.H0311 as tb1_H0311"
        SQL &= ",tb1.H0313 as tb1_H0313"
        SQL &= ",tb1.H0314 as tb1_H0314"
        SQL &= ",tb1.H0321 as tb1_H0321"
        SQL &= ",tb1.H0331 as tb1_H0331"
        SQL &= ",tb1.H0332 as tb1_H0332"
        SQL &= ",tb1.H0333 as tb1_H0333"
        SQL &= ",tb1.H0334 as tb1_H0334"
        SQL &= ",tb1.H0341 as tb1_H0341"
        SQL &= ",tb1.H0342 as tb1_H0342"
        SQL &= ",tb1.H0343 as tb1_H0343"
        SQL &= ",tb1.H0344 as tb1_H0344"
        SQL &= ",tb1.H0351 as tb1_H0351"
        SQL &= ",tb1.H0352 as tb1_H0352"
        SQL &= ",tb1.H0353 as tb1_H0353"
        SQL &= ",tb1.H0354 as tb1_H0354"
        SQL &= ",tb1.H0372 as tb1_H0372"
        SQL &= ",tb1.H0382 as tb1_H0382"

        SQL &= " from HENY071 as tb1"
        SQL &= "  where tb1.NENDO = " & " '" & Me.FiscalYear & "' "
        SQL &= " and  tb1.TCD =  " & Me.PrefectureNumber.ToString
        ' gikbn1 is pasted into the SQL as a literal, so each OR branch is enabled or disabled by
        ' a constant comparison inside the query itself.
        SQL &= " and  ((tb1.HCD =  " & Me.InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        ' The scalar subquery looks up SEL for the row's own TCD and HCD; a missing master row
        ' yields NULL, which never equals 1.
        SQL &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        ' 001 and 299 are numeric literals, so this is the range 1 to 299 on HCD.
        SQL &= "  and  tb1.HCD between 001 and 299 "   '保険者

        Try

            myReader = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and the function still returns True.
            If myReader.HasRows = True Then
                Dim H0011, H0012, H0021, H0032, H0051, H0052 As Decimal
                Dim H0092, H0102, H0112, H0192, H0202, H0212 As Decimal
                Dim H0291, H0292 As Decimal
                Dim H0331, H0332, H0333, H0334 As Decimal
                Dim H0372, H0382 As Decimal
                Dim W1 As Decimal
                Dim W2, W3, W4 As Decimal
                Dim W5, W6, W8, W9, W10 As Decimal
                Dim W11, W12, W13, W14, W15, W16, W17, W18 As Decimal
                Dim W19, W20, W21, W22 As Decimal
                Dim W23, W24, W25, W26, W27, W28, W29, W30 As Decimal

                Dim SQL2 As String

                While myReader.Read
                    ' CDec fails on a NULL column, which aborts the whole run through the Catch
                    ' below; rows already updated stay updated.
                    H0011 = CDec(myReader("tb1_H0011"))
                    H0012 = CDec(myReader("tb1_H0012"))
                    H0021 = CDec(myReader("tb1_H0021"))
                    H0032 = CDec(myReader("tb1_H0032"))
                    H0051 = CDec(myReader("tb1_H0051"))
                    H0052 = CDec(myReader("tb1_H0052"))
                    H0092 = CDec(myReader("tb1_H0092"))
                    H0102 = CDec(myReader("tb1_H0102"))
                    H0112 = CDec(myReader("tb1_H0112"))

                    H0192 = CDec(myReader("tb1_H0192"))
                    H0202 = CDec(myReader("tb1_H0202"))
                    H0212 = CDec(myReader("tb1_H0212"))

                    H0291 = CDec(myReader("tb1_H0291"))
                    H0292 = CDec(myReader("tb1_H0292"))
                    H0331 = CDec(myReader("tb1_H0331"))
                    H0332 = CDec(myReader("tb1_H0332"))
                    H0333 = CDec(myReader("tb1_H0333"))
                    H0334 = CDec(myReader("tb1_H0334"))
                    H0372 = CDec(myReader("tb1_H0372"))
                    H0382 = CDec(myReader("tb1_H0382"))

                    ' W1 is H0012 per whole block of 8 in H0011; for example H0011=20 and
                    ' H0012=100 give 20/8=2.5, down to 2, then 100/2=50. The "< 8" guard returns 0
                    ' where the block count would be 0, which avoids dividing by zero.
                    W1 = _commonHelper.Round(If(H0011 < 8, 0, H0012 / _commonHelper.Round(H0011 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)

                    W2 = H0011 + H0021
                    ' Same pattern with blocks of 12 over W2; for example W2=25 gives 2 blocks, so
                    ' H0032=90 yields W3=45.
                    W3 = _commonHelper.Round(If(W2 < 12, 0, H0032 / _commonHelper.Round(W2 / 12, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)
                    ' Ratio kept to 3 decimals; for example H0011=20 and H0021=5 give W2=25 and
                    ' W4=1.25. A zero denominator yields 0.
                    W4 = _commonHelper.Round(If(H0011 = 0, 0, W2 / H0011), 3, enmRoundType.ROUND_DOWN)
                    W5 = _commonHelper.Round(If(W1 = 0, 0, W3 / W1), 3, enmRoundType.ROUND_DOWN)
                    W6 = _commonHelper.Round(If(H0051 < 8, 0, H0052 / _commonHelper.Round(H0051 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)
                    ' W8 applies the W4 ratio to H0051; W10 below is W8 per 12, rounded down.
                    W8 = _commonHelper.Round(W4 * H0051, 0, enmRoundType.ROUND_DOWN)
                    W9 = _commonHelper.Round(W5 * W6, 0, enmRoundType.ROUND_DOWN)
                    W10 = _commonHelper.Round(W8 / 12, 0, enmRoundType.ROUND_DOWN)
                    ' W11 takes the larger of two rounded-down step sizes, (H0372-H0092)/6 and
                    ' (H0102-H0092)/7, then floors the chosen one at 0. For example, 30/6=5 beats
                    ' 21/7=3, giving 5; if the winner is not positive the result is 0.
                    W11 = _commonHelper.Round(If(_commonHelper.Round((H0372 - H0092) / 6, 0, enmRoundType.ROUND_DOWN) > _commonHelper.Round((H0102 - H0092) / 7, 0, enmRoundType.ROUND_DOWN), If(_commonHelper.Round((H0372 - H0092) / 6, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((H0372 - H0092) / 6, 0, enmRoundType.ROUND_DOWN), 0), If((_commonHelper.Round((H0102 - H0092) / 7, 0, enmRoundType.ROUND_DOWN)) > 0, _commonHelper.Round((H0102 - H0092) / 7, 0, enmRoundType.ROUND_DOWN), 0)), 0, enmRoundType.ROUND_DOWN)
                    ' W12 to W15 are a four-step series that starts at H0102+W11 (clamped to 0)
                    ' and adds W11 each step. For example, H0102=121 and W11=5 give 126, 131, 136
                    ' and 141, so W16=534.
                    W12 = If((H0102 + W11) < 0, 0, H0102 + W11)
                    W13 = W12 + W11
                    W14 = W13 + W11
                    W15 = W14 + W11
                    W16 = W12 + W13 + W14 + W15
                    ' Mirrors the W11 to W16 chain for the H0192/H0202/H0382 group.
                    W17 = _commonHelper.Round(If(_commonHelper.Round((H0382 - H0192) / 6, 0, enmRoundType.ROUND_DOWN) > _commonHelper.Round((H0202 - H0192) / 7, 0, enmRoundType.ROUND_DOWN), If(_commonHelper.Round((H0382 - H0192) / 6, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((H0382 - H0192) / 6, 0, enmRoundType.ROUND_DOWN), 0), If((_commonHelper.Round((H0202 - H0192) / 7, 0, enmRoundType.ROUND_DOWN)) > 0, _commonHelper.Round((H0202 - H0192) / 7, 0, enmRoundType.ROUND_DOWN), 0)), 0, enmRoundType.ROUND_DOWN)
                    W18 = If((H0202 + W17) < 0, 0, H0202 + W17)
                    W19 = W18 + W17
                    W20 = W19 + W17
                    W21 = W20 + W17
                    W22 = W18 + W19 + W20 + W21

                    ' W23 to W26 repeat the W6, W8, W9 and W10 pattern for the H0291/H0292 inputs,
                    ' reusing the W4 and W5 ratios.
                    W23 = _commonHelper.Round(If(H0291 < 8, 0, H0292 / _commonHelper.Round(H0291 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)
                    W24 = _commonHelper.Round(W4 * H0291, 0, enmRoundType.ROUND_DOWN)
                    W25 = _commonHelper.Round(W5 * W23, 0, enmRoundType.ROUND_DOWN)
                    W26 = _commonHelper.Round(W24 / 12, 0, enmRoundType.ROUND_DOWN)
                    ' (x*4)/8 is half of x rounded down; for example H0331=7 gives 28/8=3.5, which
                    ' becomes 3.
                    W27 = _commonHelper.Round((H0331 * 4) / 8, 0, enmRoundType.ROUND_DOWN)
                    W28 = _commonHelper.Round((H0332 * 4) / 8, 0, enmRoundType.ROUND_DOWN)
                    W29 = _commonHelper.Round((H0333 * 4) / 8, 0, enmRoundType.ROUND_DOWN)
                    W30 = _commonHelper.Round((H0334 * 4) / 8, 0, enmRoundType.ROUND_DOWN)

                    ' One UPDATE is built and executed per row while the reader is still open.
                    ' Re-rounding values that were already rounded down leaves them unchanged.
                    SQL2 = "UPDATE HENY071 SET "
                    SQL2 &= " H0013 =  " & _commonHelper.Round(W1, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0031 =  " & W2
                    SQL2 &= ",H0033 =  " & _commonHelper.Round(W3, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0041 =  " & _commonHelper.Round(W4, 3, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0043 =  " & _commonHelper.Round(W5, 3, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0053 =  " & _commonHelper.Round(W6, 0, enmRoundType.ROUND_DOWN)
                    ' In VB, subtraction binds tighter than &, so W8 - H0051 is computed as a
                    ' number before it is appended.
                    SQL2 &= ",H0061 =  " & W8 - H0051
                    SQL2 &= ",H0071 =  " & _commonHelper.Round(W8, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0073 =  " & _commonHelper.Round(W9, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0074 =  " & _commonHelper.Round(W9 * W10, 0, enmRoundType.ROUND_DOWN)
                    ' This recomputes W8/12, the same value as W10.
                    SQL2 &= ",H0081_A =  " & _commonHelper.Round(W8 / 12, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0122 =  " & _commonHelper.Round(W11, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0134 =  " & W12
                    SQL2 &= ",H0144 =  " & W13
                    SQL2 &= ",H0154 =  " & W14
                    SQL2 &= ",H0164 =  " & W15
                    SQL2 &= ",H0174 =  " & W16
                    ' The running total H0112+W16 is clamped so that a negative sum is stored as
                    ' 0; H0284 below does the same with H0212+W22.
                    SQL2 &= ",H0184 =  " & If((H0112 + W16) < 0, 0, H0112 + W16)
                    SQL2 &= ",H0222 =  " & _commonHelper.Round(W17, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0234 =  " & W18
                    SQL2 &= ",H0244 =  " & W19
                    SQL2 &= ",H0254 =  " & W20
                    SQL2 &= ",H0264 =  " & W21
                    SQL2 &= ",H0274 =  " & W22
                    SQL2 &= ",H0284 =  " & If((H0212 + W22) < 0, 0, H0212 + W22)
                    SQL2 &= ",H0293 =  " & _commonHelper.Round(W23, 0, enmRoundType.ROUND_DOWN)
                    ' W24 - H0291 is evaluated before concatenation, as for H0061.
                    SQL2 &= ",H0301 =  " & W24 - H0291
                    SQL2 &= ",H0311 =  " & _commonHelper.Round(W24, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0313 =  " & _commonHelper.Round(W25, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0314 =  " & _commonHelper.Round(W25 * W26, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0321 =  " & _commonHelper.Round(W26, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0341 =  " & _commonHelper.Round(W27, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0342 =  " & _commonHelper.Round(W28, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0343 =  " & _commonHelper.Round(W29, 0, enmRoundType.ROUND_DOWN)
                    SQL2 &= ",H0344 =  " & _commonHelper.Round(W30, 0, enmRoundType.ROUND_DOWN)
                    ' + binds tighter than &, so each H035x column stores the numeric sum of the
                    ' input and its half.
                    SQL2 &= ",H0351 =  " & H0331 + W27
                    SQL2 &= ",H0352 =  " & H0332 + W28
                    SQL2 &= ",H0353 =  " & H0333 + W29
                    SQL2 &= ",H0354 =  " & H0334 + W30
                    ' PKSEQ from the current reader row targets exactly the row whose values were
                    ' just read.
                    SQL2 += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL2)
                End While
            End If
            ' Reached only when every row has been updated without an exception.
            flag = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers see where the failure happened.
            Throw New Exception("H06更 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path; it is Nothing only
            ' if ExecuteSql2 threw before returning.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return flag
    End Function
End Class
