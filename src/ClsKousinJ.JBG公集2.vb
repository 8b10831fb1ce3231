' Recomputes derived total columns in the JBNG table for every row of the current FiscalYear and
' PrefectureNumber whose HCD is 999. An outer reader lists the matching PKSEQ keys. For each key,
' a second query reads the input columns, the derived values are computed as Decimal, and an
' UPDATE writes them back to the same key. The outer reader stays open while these per-row queries
' and updates run. Any failure is rethrown with the method name in front of the message.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every matching row has been updated, including when no row matches. It
    ''' never returns False, because every error path throws instead.
    ''' </summary>
    Public Function JBG公集2() As Boolean
        Dim wkReader As OdbcDataReader = Nothing
        Dim wkReader2 As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim rtn As Boolean = False

        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"

        strSQL &= " from JBNG as tb1"
        ' FiscalYear goes into the SQL as a quoted string and PrefectureNumber as a bare number.
        ' HCD is fixed at 999, so only those rows are recalculated.
        strSQL &= "  where tb1.NENDO = " _
        & " '" & FiscalYear & "'  " & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  tb1.HCD = 999 "

        Try
            wkReader = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped, nothing is written, and the method still
            ' returns True.
            If wkReader.HasRows = True Then
                While wkReader.Read()
                    strSQL = "select "
                    strSQL &= " tb1.NENDO as tb1_NENDO "
                    strSQL &= ",tb1.TCD   as tb1_TCD "
                    strSQL &= ",tb1.HCD as tb1_HCD"
                    strSQL &= ",tb1.DIV as tb1_DIV"
                    strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
                    strSQL &= ",tb1.JB0011 as tb1_JB0011"
                    strSQL &= ",tb1.JB0012 as tb1_JB0012"
                    strSQL &= ",tb1.JB0013 as tb1_JB0013"
                    strSQL &= ",tb1.JB0014 as tb1_JB0014"
                    strSQL &= ",tb1.JB0021 as tb1_JB0021"
                    strSQL &= ",tb1.JB0022 as tb1_JB0022"
                    strSQL &= ",tb1.JB0023 as tb1_JB0023"
                    strSQL &= ",tb1.JB0024 as tb1_JB0024"
                    strSQL &= ",tb1.JB0031 as tb1_JB0031"
                    strSQL &= ",tb1.JB0032 as tb1_JB0032"
                    strSQL &= ",tb1.JB0033 as tb1_JB0033"
                    strSQL &= ",tb1.JB0034 as tb1_JB0034"
                    strSQL &= ",tb1.JB0041 as tb1_JB0041"
                    strSQL &= ",tb1.JB0042 as tb1_JB0042"
                    strSQL &= ",tb1.JB0043 as tb1_JB0043"
                    strSQL &= ",tb1.JB0044 as tb1_JB0044"
                    strSQL &= ",tb1.JB0051 as tb1_JB0051"
                    strSQL &= ",tb1.JB0052 as tb1_JB0052"
                    strSQL &= ",tb1.JB0053 as tb1_JB0053"
                    strSQL &= ",tb1.JB0054 as tb1_JB0054"
                    strSQL &= ",tb1.JB0061 as tb1_JB0061"
                    strSQL &= ",tb1.JB0062 as tb1_JB0062"
                    strSQL &= ",tb1.JB0063 as tb1_JB0063"
                    strSQL &= ",tb1.JB0064 as tb1_JB0064"
                    strSQL &= ",tb1.JB0071 as tb1_JB0071"
                    strSQL &= ",tb1.JB0072 as tb1_JB0072"
                    strSQL &= ",tb1.JB0075 as tb1_JB0075"
                    strSQL &= ",tb1.JB0131 as tb1_JB0131"
                    strSQL &= ",tb1.JB0132 as tb1_JB0132"
                    strSQL &= ",tb1.JB0135 as tb1_JB0135"
                    strSQL &= ",tb1.JB0082 as tb1_JB0082"
                    strSQL &= ",tb1.JB0085 as tb1_JB0085"

                    strSQL &= ",tb1.JB0091 as tb1_JB0091"
                    strSQL &= ",tb1.JB0092 as tb1_JB0092"
                    strSQL &= ",tb1.JB0095 as tb1_JB0095"
                    strSQL &= ",tb1.JB0121 as tb1_JB0121"
                    strSQL &= ",tb1.JB0122 as tb1_JB0122"
                    strSQL &= ",tb1.JB0125 as tb1_JB0125"

                    strSQL &= ",tb1.JB0101 as tb1_JB0101"
                    strSQL &= ",tb1.JB0102 as tb1_JB0102"
                    strSQL &= ",tb1.JB0105 as tb1_JB0105"
                    strSQL &= " from JBNG as tb1"
                    ' Reloads the full row by its key, using the PKSEQ value from the outer reader
                    ' as it stands.
                    strSQL &= " where PKSEQ = " & wkReader("tb1_PKSEQ") & ";"

                    wkReader2 = _database.ExecuteSql2(strSQL)
                    wkReader2.Read()

                    ' Under Option Strict Off each column is converted implicitly to Decimal. A
                    ' NULL column cannot convert and throws, which stops the whole run after the
                    ' earlier rows have already been updated.
                    Dim JB0011 As Decimal = wkReader2("tb1_JB0011")
                    Dim JB0012 As Decimal = wkReader2("tb1_JB0012")
                    Dim JB0013 As Decimal = wkReader2("tb1_JB0013")
                    Dim JB0014 As Decimal = wkReader2("tb1_JB0014")

                    Dim JB0021 As Decimal = wkReader2("tb1_JB0021")
                    Dim JB0022 As Decimal = wkReader2("tb1_JB0022")
                    Dim JB0023 As Decimal = wkReader2("tb1_JB0023")
                    Dim JB0024 As Decimal = wkReader2("tb1_JB0024")

                    Dim JB0031 As Decimal = wkReader2("tb1_JB0031")
                    Dim JB0032 As Decimal = wkReader2("tb1_JB0032")
                    Dim JB0033 As Decimal = wkReader2("tb1_JB0033")
                    Dim JB0034 As Decimal = wkReader2("tb1_JB0034")

                    Dim JB0041 As Decimal = wkReader2("tb1_JB0041")
                    Dim JB0042 As Decimal = wkReader2("tb1_JB0042")
                    Dim JB0043 As Decimal = wkReader2("tb1_JB0043")
                    Dim JB0044 As Decimal = wkReader2("tb1_JB0044")

                    Dim JB0051 As Decimal = wkReader2("tb1_JB0051")
                    Dim JB0052 As Decimal = wkReader2("tb1_JB0052")
                    Dim JB0053 As Decimal = wkReader2("tb1_JB0053")
                    Dim JB0054 As Decimal = wkReader2("tb1_JB0054")

                    Dim JB0061 As Decimal = wkReader2("tb1_JB0061")
                    Dim JB0062 As Decimal = wkReader2("tb1_JB0062")
                    Dim JB0063 As Decimal = wkReader2("tb1_JB0063")
                    Dim JB0064 As Decimal = wkReader2("tb1_JB0064")

                    Dim JB0071 As Decimal = wkReader2("tb1_JB0071")
                    Dim JB0072 As Decimal = wkReader2("tb1_JB0072")
                    Dim JB0075 As Decimal = wkReader2("tb1_JB0075")

                    Dim JB0131 As Decimal = wkReader2("tb1_JB0131")
                    Dim JB0132 As Decimal = wkReader2("tb1_JB0132")
                    Dim JB0135 As Decimal = wkReader2("tb1_JB0135")

                    Dim JB0082 As Decimal = wkReader2("tb1_JB0082")
                    Dim JB0085 As Decimal = wkReader2("tb1_JB0085")

                    Dim JB0091 As Decimal = wkReader2("tb1_JB0091")
                    Dim JB0092 As Decimal = wkReader2("tb1_JB0092")
                    Dim JB0095 As Decimal = wkReader2("tb1_JB0095")

                    Dim JB0121 As Decimal = wkReader2("tb1_JB0121")
                    Dim JB0122 As Decimal = wkReader2("tb1_JB0122")
                    Dim JB0125 As Decimal = wkReader2("tb1_JB0125")

                    Dim JB0101 As Decimal = wkReader2("tb1_JB0101")
                    Dim JB0102 As Decimal = wkReader2("tb1_JB0102")
                    Dim JB0105 As Decimal = wkReader2("tb1_JB0105")

                    ' Groups 07, 09 and 10 follow xx3 = xx1 - xx2 - xx5; for example JB0071=100,
                    ' JB0072=30 and JB0075=20 give JB0073=50. These locals are kept because the
                    ' 11x totals below reuse them.
                    Dim JB0073 As Decimal = JB0071 - JB0072 - JB0075
                    ' Group 08 has no xx81 column read, so its balance starts from zero. JB0082=10
                    ' and JB0085=5 give JB0083=-15.
                    Dim JB0083 As Decimal = 0 - JB0082 - JB0085
                    Dim JB0093 As Decimal = JB0091 - JB0092 - JB0095
                    Dim JB0103 As Decimal = JB0101 - JB0102 - JB0105

                    strSQL = "UPDATE JBNG SET "
                    ' In VB, & binds more loosely than + and -, so each sum is computed first and
                    ' then appended as text. Groups 01 to 06 use xx5 = xx1 - xx2 + xx3 + xx4; for
                    ' example 100 - 40 + 5 + 3 = 68.
                    strSQL &= " JB0015 = " & JB0011 - JB0012 + JB0013 + JB0014
                    strSQL &= ",JB0025 = " & JB0021 - JB0022 + JB0023 + JB0024
                    strSQL &= ",JB0035 = " & JB0031 - JB0032 + JB0033 + JB0034
                    strSQL &= ",JB0045 = " & JB0041 - JB0042 + JB0043 + JB0044
                    strSQL &= ",JB0055 = " & JB0051 - JB0052 + JB0053 + JB0054
                    strSQL &= ",JB0065 = " & JB0061 - JB0062 + JB0063 + JB0064
                    strSQL &= ",JB0073 = " & JB0073
                    strSQL &= ",JB0083 = " & JB0083
                    strSQL &= ",JB0093 = " & JB0093
                    strSQL &= ",JB0103 = " & JB0103
                    ' JB0111 adds only the xx1 values of groups 07, 09 and 10, since group 08 has
                    ' no xx1. JB0112, JB0113 and JB0115 add all four groups, so group 08's
                    ' negative JB0083 lowers JB0113; for example 50 + (-15) = 35 before groups 09
                    ' and 10 are added.
                    strSQL &= ",JB0111 = " & JB0071 + JB0091 + JB0101
                    strSQL &= ",JB0112 = " & JB0072 + JB0082 + JB0092 + JB0102
                    strSQL &= ",JB0113 = " & JB0073 + JB0083 + JB0093 + JB0103
                    strSQL &= ",JB0115 = " & JB0075 + JB0085 + JB0095 + JB0105
                    ' Groups 12 and 13 use the same xx3 = xx1 - xx2 - xx5 rule but are left out of
                    ' the 11x totals.
                    strSQL &= ",JB0123 = " & JB0121 - JB0122 - JB0125
                    strSQL &= ",JB0133 = " & JB0131 - JB0132 - JB0135

                    ' Every value is already held in locals, so the inner reader can be closed
                    ' before the update runs. The Finally block disposes it again only for the
                    ' last row.
                    wkReader2.Dispose()

                    ' The WHERE clause targets the same PKSEQ that was just read, so each update
                    ' touches exactly the row its values came from.
                    strSQL += " where PKSEQ = " & wkReader("tb1_PKSEQ") & ";"

                    ' Each row is written by its own statement while the loop is still running.
                    _database.ExecuteSql(strSQL)
                End While
            End If

            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed with
            ' the method name so the caller can tell which step failed.
            Throw New Exception("JBG公集2 " & ex.Message, ex)
        Finally
            ' Both readers are disposed whether the loop finishes or fails.
            If wkReader2 IsNot Nothing Then
                wkReader2.Dispose()
            End If
            If wkReader IsNot Nothing Then
                wkReader.Dispose()
            End If
        End Try
        ' This line is reached only on success, with rtn set to True.
        Return rtn
    End Function


End Class
