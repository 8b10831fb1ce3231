' Recomputes the derived total columns of JISY041 rows for one fiscal year, one prefecture and a
' chosen set of insurers. J03更 reads the matching rows through an ODBC reader and takes each
' item's count and cost-amount pair. It sums them into two subtotals and a grand total, then
' writes the totals back with one UPDATE per row, keyed by PKSEQ. FiscalYear, PrefectureNumber,
' InsurerNumber and _database are used as they stand, so they must be set before the call.
Option Explicit On

Imports BRINOVAN.Const.Cls_Captions
Imports System.Data.Odbc
Imports BRINOVAN.Const.SK

Partial Public Class ClsKousinJ
#Region "宣言"

    '都道府県
    '保険者
    '年度

#End Region
    ''' <summary>
    ''' gikbn1 picks the scope: 0 matches only the insurer InsurerNumber, 1 matches every insurer
    ''' whose 保険者マスタ row has SEL = 1, and any other value matches no row. The function returns True
    ''' once the loop ends; a failure is thrown rather than returned as False.
    ''' </summary>
    Function J03更(gikbn1 As Integer) As Boolean
        Dim tb1_Reader As OdbcDataReader = Nothing
        J03更 = False
        Dim SQLSTR As String

        '計 ump401
        SQLSTR = "select "
        ' J0051/J0052, J0141/J0142 and J0151/J0152 are selected but never read, because they are
        ' the outputs the loop overwrites.
        SQLSTR &= " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR &= ",tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TUKI as tb1_TUKI"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.DIV as tb1_DIV"
        SQLSTR &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTR &= ",tb1.J0011 as tb1_J0011"
        SQLSTR &= ",tb1.J0012 as tb1_J0012"
        SQLSTR &= ",tb1.J0021 as tb1_J0021"
        SQLSTR &= ",tb1.J0022 as tb1_J0022"
        SQLSTR &= ",tb1.J0031 as tb1_J0031"
        SQLSTR &= ",tb1.J0032 as tb1_J0032"
        SQLSTR &= ",tb1.J0041 as tb1_J0041"
        SQLSTR &= ",tb1.J0042 as tb1_J0042"
        SQLSTR &= ",tb1.J0051 as tb1_J0051"
        SQLSTR &= ",tb1.J0052 as tb1_J0052"
        SQLSTR &= ",tb1.J0061 as tb1_J0061"
        SQLSTR &= ",tb1.J0062 as tb1_J0062"
        SQLSTR &= ",tb1.J0071 as tb1_J0071"
        SQLSTR &= ",tb1.J0072 as tb1_J0072"
        SQLSTR &= ",tb1.J0081 as tb1_J0081"
        SQLSTR &= ",tb1.J0082 as tb1_J0082"
        SQLSTR &= ",tb1.J0091 as tb1_J0091"
        SQLSTR &= ",tb1.J0092 as tb1_J0092"
        SQLSTR &= ",tb1.J0101 as tb1_J0101"
        SQLSTR &= ",tb1.J0102 as tb1_J0102"
        SQLSTR &= ",tb1.J0111 as tb1_J0111"
        SQLSTR &= ",tb1.J0112 as tb1_J0112"
        SQLSTR &= ",tb1.J0121 as tb1_J0121"
        SQLSTR &= ",tb1.J0122 as tb1_J0122"
        SQLSTR &= ",tb1.J0131 as tb1_J0131"
        SQLSTR &= ",tb1.J0132 as tb1_J0132"
        SQLSTR &= ",tb1.J0141 as tb1_J0141"
        SQLSTR &= ",tb1.J0142 as tb1_J0142"
        SQLSTR &= ",tb1.J0151 as tb1_J0151"
        SQLSTR &= ",tb1.J0152 as tb1_J0152"
        SQLSTR &= " from JISY041 as tb1"

        ' gikbn1 goes into the text as a literal, so each branch becomes a constant test such as
        ' "1 = 0". BETWEEN is inclusive, so HCD 300 and 887 both qualify in either branch. With
        ' gikbn1 = 1, an insurer with no master row gives NULL and is left out.
        SQLSTR &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and " _
                & " " _
                & "((tb1.HCD =  " & InsurerNumber.ToString & "  and " _
                & "  " & gikbn1.ToString & " = 0) or" _
                & " ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD) " _
                & " = 1 " _
                & " and " _
                & "  " & gikbn1.ToString & "= 1))" _
                & "  and " _
                & " tb1.HCD" _
                & " between 300 and 887 "

        Try
            tb1_Reader = _database.ExecuteSql2(SQLSTR)
            Dim UPDSTR As String

            ' With no matching rows the loop is skipped and the function still returns True.
            If tb1_Reader.HasRows = True Then
                While tb1_Reader.Read
                    ' CDec on a NULL column throws, which ends the whole run through the Catch
                    ' below.
                    Dim tb1_第１表高額療養費算定1 As Decimal = CDec(tb1_Reader("tb1_J0011"))  '(件数)
                    Dim tb1_第１表高額療養費算定2 As Decimal = CDec(tb1_Reader("tb1_J0012"))  '(費用額)

                    Dim tb1_第１表一部負担還1 As Decimal = CDec(tb1_Reader("tb1_J0021"))  '(件数)
                    Dim tb1_第１表一部負担還2 As Decimal = CDec(tb1_Reader("tb1_J0022"))  '(費用額)

                    Dim tb1_第１表食事療養費1 As Decimal = CDec(tb1_Reader("tb1_J0031"))  '(件数)
                    Dim tb1_第１表食事療養費2 As Decimal = CDec(tb1_Reader("tb1_J0032"))  '(費用額)

                    Dim tb1_第１表入院時食事療1 As Decimal = CDec(tb1_Reader("tb1_J0041"))  '(件数)
                    Dim tb1_第１表入院時食事療2 As Decimal = CDec(tb1_Reader("tb1_J0042"))  '(費用額)

                    Dim tb1_第１表出産費１１ As Decimal = CDec(tb1_Reader("tb1_J0061"))  '(件数)
                    Dim tb1_第１表出産費１２ As Decimal = CDec(tb1_Reader("tb1_J0062"))  '(費用額)

                    Dim tb1_第１表資格確認1 As Decimal = CDec(tb1_Reader("tb1_J0071"))  '(件数)
                    Dim tb1_第１表資格確認2 As Decimal = CDec(tb1_Reader("tb1_J0072"))  '(費用額)

                    Dim tb1_第１表証交付料1 As Decimal = CDec(tb1_Reader("tb1_J0081"))  '(件数)
                    Dim tb1_第１表証交付料2 As Decimal = CDec(tb1_Reader("tb1_J0082"))  '(費用額)

                    Dim tb1_一定額負担１１ As Decimal = CDec(tb1_Reader("tb1_J0091"))  '(件数)
                    Dim tb1_一定額負担１２ As Decimal = CDec(tb1_Reader("tb1_J0092"))  '(費用額)

                    Dim tb1_特別療養費0P12 As Decimal = CDec(tb1_Reader("tb1_J0101"))  '(件数)
                    Dim tb1_特別療養費0P22 As Decimal = CDec(tb1_Reader("tb1_J0102"))  '(費用額)

                    Dim tb1_特別療養費０１２ As Decimal = CDec(tb1_Reader("tb1_J0111"))  '(件数)
                    Dim tb1_特別療養費０２２ As Decimal = CDec(tb1_Reader("tb1_J0112"))  '(費用額)

                    Dim tb1_医療高額療２１２ As Decimal = CDec(tb1_Reader("tb1_J0121"))  '(件数)
                    Dim tb1_医療高額療２２２ As Decimal = CDec(tb1_Reader("tb1_J0122"))  '(費用額)

                    ' J0131/J0132 feed the 第7 total, not the 第5 total that is written to
                    ' J0051/J0052.
                    Dim tb1_第5療養費計1 As Decimal = CDec(tb1_Reader("tb1_J0131"))  '(件数)
                    Dim tb1_第5療養費計2 As Decimal = CDec(tb1_Reader("tb1_J0132"))  '(費用額)

                    'ump401
                    Dim 第5療養費計1 As Decimal = tb1_第１表高額療養費算定1 + tb1_第１表一部負担還1 + tb1_第１表食事療養費1 + tb1_第１表入院時食事療1 '(件数)
                    ' The 第5 totals add the J001x through J004x pairs; for example, counts 3, 1, 2
                    ' and 4 give J0051 = 10.
                    Dim 第5療養費計2 As Decimal = tb1_第１表高額療養費算定2 + tb1_第１表一部負担還2 + tb1_第１表食事療養費2 + tb1_第１表入院時食事療2 '(費用額)
                    ' The 第7 totals add the eight pairs J006x through J013x; for example, counts
                    ' 1, 0, 2, 0, 0, 1, 1 and 0 give J0141 = 5.
                    Dim 第7療養費計1 As Decimal = tb1_第１表出産費１１ + tb1_第１表資格確認1 + tb1_第１表証交付料1 + tb1_一定額負担１１ + tb1_特別療養費0P12 + tb1_特別療養費０１２ + tb1_医療高額療２１２ + tb1_第5療養費計1 '(件数)
                    Dim 第7療養費計2 As Decimal = tb1_第１表出産費１２ + tb1_第１表資格確認2 + tb1_第１表証交付料2 + tb1_一定額負担１２ + tb1_特別療養費0P22 + tb1_特別療養費０２２ + tb1_医療高額療２２２ + tb1_第5療養費計2 '(費用額)

                    UPDSTR = "UPDATE JISY041 SET "
                    UPDSTR &= " J0051 =  " & 第5療養費計1
                    UPDSTR &= ",J0052 =  " & 第5療養費計2
                    UPDSTR &= ",J0141 =  " & 第7療養費計1
                    UPDSTR &= ",J0142 =  " & 第7療養費計2
                    ' The grand total is 第5 plus 第7, so 10 + 5 gives J0151 = 15.
                    UPDSTR &= ",J0151 =  " & 第5療養費計1 + 第7療養費計1 'ump401
                    UPDSTR &= ",J0152 =  " & 第5療養費計2 + 第7療養費計2 'ump401

                    ' PKSEQ ties each UPDATE to the single row just read.
                    UPDSTR += " where PKSEQ = " & tb1_Reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(UPDSTR)


                End While
            End If

            J03更 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the cause is kept as InnerException.
            ' Rows updated before the failure are not rolled back here.
            Throw New Exception("J03更 " & ex.Message, ex)
        Finally
            ' Disposing here frees the reader on both the success path and the failure path.
            If tb1_Reader IsNot Nothing Then
                tb1_Reader.Dispose()
            End If
        End Try

    End Function


End Class
