' Rebuilds nine numbered slots on JISY07021 rows from the work table JISY07WK. J06021更ST ranks the
' work rows and writes the rank into their DIV. J06021更12 resets every slot column on the selected
' DIV 00 rows of JISY07021: J1001xx–J1004xx and J1040xx become blank and J1041xx, J1044xx and
' J1045xx become 0, for xx 01 to 09. J06021更13 joins those rows to the work table and copies each
' work row into the slot named by its DIV. It writes only the slots it finds rows for and leaves
' the rest as 12 left them. All three use the shared _database connection, and 12 and 13 filter by
' the class's FiscalYear, PrefectureNumber and InsurerNumber.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
#Region "グローバル"

#End Region

#Region "Form"

#End Region

#Region "メソッド(public Sub/Function)"


#End Region

#Region "メソッド(private Sub/Function)"

#End Region

#Region "一般関数(private Sub/Function)"

    ''' <summary>
    ''' Ranks every JISY07WK row within its run of equal TCD and HCD and stores the rank in DIV.
    ''' Because of the sort order, rank 1 is the largest J0041, and ties are ordered by J0001.
    ''' Example: three rows with HCD 5 and J0041 300, 200, 200 (J0001 'A', 'B') get DIV 1, 2, 3. TCD
    ''' is not in the sort, so a change of TCD inside one HCD restarts the count whenever it occurs
    ''' between consecutive rows.
    ''' </summary>
    Public Function J06021更ST() As Boolean

        Dim rs1 As OdbcDataReader = Nothing

        ' The return value is True only after every row is updated; a failure leaves through the
        ' Catch as an exception, so False is never actually returned.
        J06021更ST = False

        Dim SQL As String
        Dim SQL2 As String = ""

        ' Both trackers start at 0. A first row with TCD 0 and HCD 0 takes the Else branch, but
        ' w_MEISAI goes from 0 to 1 there, so it still gets rank 1.
        Dim w_TCD As Integer = 0
        Dim w_HCD As Integer = 0
        Dim w_MEISAI As Integer = 0

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0040 as tb1_J0040"
        SQL = SQL & ",tb1.J0041 as tb1_J0041"
        SQL = SQL & ",tb1.J0042 as tb1_J0042"
        SQL = SQL & ",tb1.J0044 as tb1_J0044"
        SQL = SQL & ",tb1.J0045 as tb1_J0045"
        SQL = SQL & " from JISY07WK as tb1"
        ' The ranking depends entirely on this ordering; the loop below only compares each row
        ' with the one before it.
        SQL = SQL & " order by tb1.HCD,tb1.J0041 desc,tb1.J0001;"

        Try
            ' The reader stays open while each UPDATE runs through _database.ExecuteSql, so rows
            ' are renumbered one at a time as they are read. An empty table leaves DIV untouched
            ' and still returns True.
            rs1 = _database.ExecuteSql2(SQL)
            If rs1.HasRows = True Then
                Do While rs1.Read() = True
                    ' With Option Strict Off the reader values are compared late-bound against the
                    ' Integer trackers. Or evaluates both sides, and either a TCD or an HCD change
                    ' starts a new group.
                    If w_TCD <> rs1.Item("tb1_TCD") Or w_HCD <> rs1.Item("tb1_HCD") Then
                        w_TCD = rs1.Item("tb1_TCD")
                        w_HCD = rs1.Item("tb1_HCD")
                        w_MEISAI = 1
                    Else
                        ' Same group as the previous row, so the rank just moves up by one.
                        w_MEISAI = w_MEISAI + 1
                    End If

                    'Update処理
                    SQL2 = "UPDATE JISY07WK SET "
                    SQL2 = SQL2 & " DIV =  " & w_MEISAI
                    ' The row is located by CHKKEY, quoted through SqlText. Every row sharing that
                    ' CHKKEY receives this same DIV value.
                    SQL2 = SQL2 & " where CHKKEY ='" & SqlText(rs1.Item("tb1_CHKKEY")) & "';"
                    _database.ExecuteSql(SQL2)
                Loop
            End If
            J06021更ST = True

        Catch ex As Exception
            ' Wraps the original exception as the inner exception and prefixes the method name to
            ' its message so the caller can tell which step failed.
            Throw New Exception("J06021更ST " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader on both the success and the error path.
            If rs1 IsNot Nothing Then rs1.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Clears all nine slots on the JISY07021 rows that J06021更13 later fills, so slots with no
    ''' matching work row end up blank or 0. Row selection uses gikbn1 exactly as J06021更13 does,
    ''' and only rows with DIV 00 are touched. Returns True when finished, even if nothing matched;
    ''' errors are rethrown with the method name prefixed.
    ''' </summary>
    Public Function J06021更12(ByVal gikbn1 As Integer) As Boolean

        Dim rs1 As OdbcDataReader = Nothing

        J06021更12 = False

        Dim SQL As String
        Dim SQL2 As String = ""

        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J100101 as tb1_J100101"
        SQL = SQL & ",tb1.J100102 as tb1_J100102"
        SQL = SQL & ",tb1.J100103 as tb1_J100103"
        SQL = SQL & ",tb1.J100104 as tb1_J100104"
        SQL = SQL & ",tb1.J100105 as tb1_J100105"
        SQL = SQL & ",tb1.J100106 as tb1_J100106"
        SQL = SQL & ",tb1.J100107 as tb1_J100107"
        SQL = SQL & ",tb1.J100108 as tb1_J100108"
        SQL = SQL & ",tb1.J100109 as tb1_J100109"
        SQL = SQL & ",tb1.J100201 as tb1_J100201"
        SQL = SQL & ",tb1.J100202 as tb1_J100202"
        SQL = SQL & ",tb1.J100203 as tb1_J100203"
        SQL = SQL & ",tb1.J100204 as tb1_J100204"
        SQL = SQL & ",tb1.J100205 as tb1_J100205"
        SQL = SQL & ",tb1.J100206 as tb1_J100206"
        SQL = SQL & ",tb1.J100207 as tb1_J100207"
        SQL = SQL & ",tb1.J100208 as tb1_J100208"
        SQL = SQL & ",tb1.J100209 as tb1_J100209"
        SQL = SQL & ",tb1.J100301 as tb1_J100301"
        SQL = SQL & ",tb1.J100302 as tb1_J100302"
        SQL = SQL & ",tb1.J100303 as tb1_J100303"
        SQL = SQL & ",tb1.J100304 as tb1_J100304"
        SQL = SQL & ",tb1.J100305 as tb1_J100305"
        SQL = SQL & ",tb1.J100306 as tb1_J100306"
        SQL = SQL & ",tb1.J100307 as tb1_J100307"
        SQL = SQL & ",tb1.J100308 as tb1_J100308"
        SQL = SQL & ",tb1.J100309 as tb1_J100309"
        SQL = SQL & ",tb1.J100401 as tb1_J100401"
        SQL = SQL & ",tb1.J100402 as tb1_J100402"
        SQL = SQL & ",tb1.J100403 as tb1_J100403"
        SQL = SQL & ",tb1.J100404 as tb1_J100404"
        SQL = SQL & ",tb1.J100405 as tb1_J100405"
        SQL = SQL & ",tb1.J100406 as tb1_J100406"
        SQL = SQL & ",tb1.J100407 as tb1_J100407"
        SQL = SQL & ",tb1.J100408 as tb1_J100408"
        SQL = SQL & ",tb1.J100409 as tb1_J100409"
        SQL = SQL & ",tb1.J104001 as tb1_J104001"
        SQL = SQL & ",tb1.J104002 as tb1_J104002"
        SQL = SQL & ",tb1.J104003 as tb1_J104003"
        SQL = SQL & ",tb1.J104004 as tb1_J104004"
        SQL = SQL & ",tb1.J104005 as tb1_J104005"
        SQL = SQL & ",tb1.J104006 as tb1_J104006"
        SQL = SQL & ",tb1.J104007 as tb1_J104007"
        SQL = SQL & ",tb1.J104008 as tb1_J104008"
        SQL = SQL & ",tb1.J104009 as tb1_J104009"
        SQL = SQL & ",tb1.J104101 as tb1_J104101"
        SQL = SQL & ",tb1.J104102 as tb1_J104102"
        SQL = SQL & ",tb1.J104103 as tb1_J104103"
        SQL = SQL & ",tb1.J104104 as tb1_J104104"
        SQL = SQL & ",tb1.J104105 as tb1_J104105"
        SQL = SQL & ",tb1.J104106 as tb1_J104106"
        SQL = SQL & ",tb1.J104107 as tb1_J104107"
        SQL = SQL & ",tb1.J104108 as tb1_J104108"
        SQL = SQL & ",tb1.J104109 as tb1_J104109"
        SQL = SQL & ",tb1.J104401 as tb1_J104401"
        SQL = SQL & ",tb1.J104402 as tb1_J104402"
        SQL = SQL & ",tb1.J104403 as tb1_J104403"
        SQL = SQL & ",tb1.J104404 as tb1_J104404"
        SQL = SQL & ",tb1.J104405 as tb1_J104405"
        SQL = SQL & ",tb1.J104406 as tb1_J104406"
        SQL = SQL & ",tb1.J104407 as tb1_J104407"
        SQL = SQL & ",tb1.J104408 as tb1_J104408"
        SQL = SQL & ",tb1.J104409 as tb1_J104409"
        SQL = SQL & ",tb1.J104501 as tb1_J104501"
        SQL = SQL & ",tb1.J104502 as tb1_J104502"
        SQL = SQL & ",tb1.J104503 as tb1_J104503"
        SQL = SQL & ",tb1.J104504 as tb1_J104504"
        SQL = SQL & ",tb1.J104505 as tb1_J104505"
        SQL = SQL & ",tb1.J104506 as tb1_J104506"
        SQL = SQL & ",tb1.J104507 as tb1_J104507"
        SQL = SQL & ",tb1.J104508 as tb1_J104508"
        SQL = SQL & ",tb1.J104509 as tb1_J104509"
        ' gikbn1 is inlined as a literal, so the WHERE reads "0 = 0" or "1 = 1". With 0, only the
        ' row for InsurerNumber qualifies. With 1, any HCD qualifies whose 保険者マスタ entry for the
        ' same TCD has SEL = 1. Any other value matches nothing. NENDO is compared as quoted text
        ' and TCD as a number.
        SQL = SQL & " from JISY07021 as tb1"
        '20200918 抽出条件修正 START
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
        & "  and  tb1.TCD =  " + PrefectureNumber.ToString() & "" _
        & "  and  ((tb1.HCD =  " + InsurerNumber.ToString() + "" _
        & "  and   " + gikbn1.ToString() + " = 0)" _
        & " or ( " _
        & "(select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
        & " and   " + gikbn1.ToString() + "= 1))" _
        & "  and  tb1.DIV = 00 "
        '20200918 抽出条件修正 END

        Try
            ' The reader stays open while each row is rewritten by PKSEQ below.
            rs1 = _database.ExecuteSql2(SQL)

            If rs1.HasRows = True Then
                Do While rs1.Read() = True

                    'Update処理
                    SQL2 = "UPDATE JISY07021 SET "
                    ' The key columns are written back with the values just read, so they keep
                    ' their contents and only the slot columns change.
                    SQL2 = SQL2 & " NENDO =  '" & SqlText(rs1.Item("tb1_NENDO")) & "'"
                    SQL2 = SQL2 & ",TCD =  " & rs1.Item("tb1_TCD") & ""
                    SQL2 = SQL2 & ",HCD =  " & rs1.Item("tb1_HCD") & ""
                    SQL2 = SQL2 & ",DIV =  " & rs1.Item("tb1_DIV") & ""
                    SQL2 = SQL2 & ",CHKKEY =  '" & SqlText(rs1.Item("tb1_CHKKEY")) & "'"

                    ' The text slot columns for slots 01–09 are set to empty strings.
                    SQL2 = SQL2 & ",J100101 =  ''"
                    SQL2 = SQL2 & ",J100102 =  ''"
                    SQL2 = SQL2 & ",J100103 =  ''"
                    SQL2 = SQL2 & ",J100104 =  ''"
                    SQL2 = SQL2 & ",J100105 =  ''"
                    SQL2 = SQL2 & ",J100106 =  ''"
                    SQL2 = SQL2 & ",J100107 =  ''"
                    SQL2 = SQL2 & ",J100108 =  ''"
                    SQL2 = SQL2 & ",J100109 =  ''"

                    SQL2 = SQL2 & ",J100201 =  ''"
                    SQL2 = SQL2 & ",J100202 =  ''"
                    SQL2 = SQL2 & ",J100203 =  ''"
                    SQL2 = SQL2 & ",J100204 =  ''"
                    SQL2 = SQL2 & ",J100205 =  ''"
                    SQL2 = SQL2 & ",J100206 =  ''"
                    SQL2 = SQL2 & ",J100207 =  ''"
                    SQL2 = SQL2 & ",J100208 =  ''"
                    SQL2 = SQL2 & ",J100209 =  ''"

                    SQL2 = SQL2 & ",J100301 =  ''"
                    SQL2 = SQL2 & ",J100302 =  ''"
                    SQL2 = SQL2 & ",J100303 =  ''"
                    SQL2 = SQL2 & ",J100304 =  ''"
                    SQL2 = SQL2 & ",J100305 =  ''"
                    SQL2 = SQL2 & ",J100306 =  ''"
                    SQL2 = SQL2 & ",J100307 =  ''"
                    SQL2 = SQL2 & ",J100308 =  ''"
                    SQL2 = SQL2 & ",J100309 =  ''"

                    SQL2 = SQL2 & ",J100401 =  ''"
                    SQL2 = SQL2 & ",J100402 =  ''"
                    SQL2 = SQL2 & ",J100403 =  ''"
                    SQL2 = SQL2 & ",J100404 =  ''"
                    SQL2 = SQL2 & ",J100405 =  ''"
                    SQL2 = SQL2 & ",J100406 =  ''"
                    SQL2 = SQL2 & ",J100407 =  ''"
                    SQL2 = SQL2 & ",J100408 =  ''"
                    SQL2 = SQL2 & ",J100409 =  ''"

                    SQL2 = SQL2 & ",J104001 =  ''"
                    SQL2 = SQL2 & ",J104002 =  ''"
                    SQL2 = SQL2 & ",J104003 =  ''"
                    SQL2 = SQL2 & ",J104004 =  ''"
                    SQL2 = SQL2 & ",J104005 =  ''"
                    SQL2 = SQL2 & ",J104006 =  ''"
                    SQL2 = SQL2 & ",J104007 =  ''"
                    SQL2 = SQL2 & ",J104008 =  ''"
                    SQL2 = SQL2 & ",J104009 =  ''"

                    ' The numeric slot columns (amount, rate, product) for slots 01–09 are set to
                    ' 0.
                    SQL2 = SQL2 & ",J104101 =  " & 0
                    SQL2 = SQL2 & ",J104102 =  " & 0
                    SQL2 = SQL2 & ",J104103 =  " & 0
                    SQL2 = SQL2 & ",J104104 =  " & 0
                    SQL2 = SQL2 & ",J104105 =  " & 0
                    SQL2 = SQL2 & ",J104106 =  " & 0
                    SQL2 = SQL2 & ",J104107 =  " & 0
                    SQL2 = SQL2 & ",J104108 =  " & 0
                    SQL2 = SQL2 & ",J104109 =  " & 0

                    SQL2 = SQL2 & ",J104401 =  " & 0
                    SQL2 = SQL2 & ",J104402 =  " & 0
                    SQL2 = SQL2 & ",J104403 =  " & 0
                    SQL2 = SQL2 & ",J104404 =  " & 0
                    SQL2 = SQL2 & ",J104405 =  " & 0
                    SQL2 = SQL2 & ",J104406 =  " & 0
                    SQL2 = SQL2 & ",J104407 =  " & 0
                    SQL2 = SQL2 & ",J104408 =  " & 0
                    SQL2 = SQL2 & ",J104409 =  " & 0

                    SQL2 = SQL2 & ",J104501 =  " & 0
                    SQL2 = SQL2 & ",J104502 =  " & 0
                    SQL2 = SQL2 & ",J104503 =  " & 0
                    SQL2 = SQL2 & ",J104504 =  " & 0
                    SQL2 = SQL2 & ",J104505 =  " & 0
                    SQL2 = SQL2 & ",J104506 =  " & 0
                    SQL2 = SQL2 & ",J104507 =  " & 0
                    SQL2 = SQL2 & ",J104508 =  " & 0
                    SQL2 = SQL2 & ",J104509 =  " & 0


                    ' PKSEQ identifies the single row just read, so each selected row gets exactly
                    ' one UPDATE.
                    SQL2 = SQL2 & " where PKSEQ = " & rs1.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL2)
                Loop
            End If
            ' Reached even when no row qualified.
            J06021更12 = True

        Catch ex As Exception
            Throw New Exception("J06021更12 " & ex.Message, ex)
        Finally
            If rs1 IsNot Nothing Then rs1.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Fills the slots of the selected DIV 00 JISY07021 rows from JISY07WK. Each work row with the
    ''' same NENDO, TCD and HCD, and with DIV up to 9, writes its J0001–J0004 and J0040 text, its
    ''' J0041 amount, its rounded J0044 rate and a product of the two into the slot whose two-digit
    ''' suffix is that DIV. A JISY07021 row that matches four work rows is updated four times, once
    ''' per slot. Row selection by gikbn1 is identical to J06021更12.
    ''' </summary>
    Public Function J06021更13(ByVal gikbn1 As Integer) As Boolean

        Dim rs1 As OdbcDataReader = Nothing

        J06021更13 = False

        Dim SQL As String
        Dim SQL2 As String = ""

        ' decWork is the amount (J0041), decRate the rounded rate (J0044), and intDiv the slot
        ' number taken from the work row's DIV.
        Dim decWork As Decimal
        Dim decRate As Decimal
        Dim intDiv As Integer

        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J100101 as tb1_J100101"
        SQL = SQL & ",tb1.J100102 as tb1_J100102"
        SQL = SQL & ",tb1.J100103 as tb1_J100103"
        SQL = SQL & ",tb1.J100104 as tb1_J100104"
        SQL = SQL & ",tb1.J100105 as tb1_J100105"
        SQL = SQL & ",tb1.J100106 as tb1_J100106"
        SQL = SQL & ",tb1.J100107 as tb1_J100107"
        SQL = SQL & ",tb1.J100108 as tb1_J100108"
        SQL = SQL & ",tb1.J100109 as tb1_J100109"
        SQL = SQL & ",tb1.J100201 as tb1_J100201"
        SQL = SQL & ",tb1.J100202 as tb1_J100202"
        SQL = SQL & ",tb1.J100203 as tb1_J100203"
        SQL = SQL & ",tb1.J100204 as tb1_J100204"
        SQL = SQL & ",tb1.J100205 as tb1_J100205"
        SQL = SQL & ",tb1.J100206 as tb1_J100206"
        SQL = SQL & ",tb1.J100207 as tb1_J100207"
        SQL = SQL & ",tb1.J100208 as tb1_J100208"
        SQL = SQL & ",tb1.J100209 as tb1_J100209"
        SQL = SQL & ",tb1.J100301 as tb1_J100301"
        SQL = SQL & ",tb1.J100302 as tb1_J100302"
        SQL = SQL & ",tb1.J100303 as tb1_J100303"
        SQL = SQL & ",tb1.J100304 as tb1_J100304"
        SQL = SQL & ",tb1.J100305 as tb1_J100305"
        SQL = SQL & ",tb1.J100306 as tb1_J100306"
        SQL = SQL & ",tb1.J100307 as tb1_J100307"
        SQL = SQL & ",tb1.J100308 as tb1_J100308"
        SQL = SQL & ",tb1.J100309 as tb1_J100309"
        SQL = SQL & ",tb1.J100401 as tb1_J100401"
        SQL = SQL & ",tb1.J100402 as tb1_J100402"
        SQL = SQL & ",tb1.J100403 as tb1_J100403"
        SQL = SQL & ",tb1.J100404 as tb1_J100404"
        SQL = SQL & ",tb1.J100405 as tb1_J100405"
        SQL = SQL & ",tb1.J100406 as tb1_J100406"
        SQL = SQL & ",tb1.J100407 as tb1_J100407"
        SQL = SQL & ",tb1.J100408 as tb1_J100408"
        SQL = SQL & ",tb1.J100409 as tb1_J100409"
        SQL = SQL & ",tb1.J104001 as tb1_J104001"
        SQL = SQL & ",tb1.J104002 as tb1_J104002"
        SQL = SQL & ",tb1.J104003 as tb1_J104003"
        SQL = SQL & ",tb1.J104004 as tb1_J104004"
        SQL = SQL & ",tb1.J104005 as tb1_J104005"
        SQL = SQL & ",tb1.J104006 as tb1_J104006"
        SQL = SQL & ",tb1.J104007 as tb1_J104007"
        SQL = SQL & ",tb1.J104008 as tb1_J104008"
        SQL = SQL & ",tb1.J104009 as tb1_J104009"
        SQL = SQL & ",tb1.J104101 as tb1_J104101"
        SQL = SQL & ",tb1.J104102 as tb1_J104102"
        SQL = SQL & ",tb1.J104103 as tb1_J104103"
        SQL = SQL & ",tb1.J104104 as tb1_J104104"
        SQL = SQL & ",tb1.J104105 as tb1_J104105"
        SQL = SQL & ",tb1.J104106 as tb1_J104106"
        SQL = SQL & ",tb1.J104107 as tb1_J104107"
        SQL = SQL & ",tb1.J104108 as tb1_J104108"
        SQL = SQL & ",tb1.J104109 as tb1_J104109"
        SQL = SQL & ",tb1.J104401 as tb1_J104401"
        SQL = SQL & ",tb1.J104402 as tb1_J104402"
        SQL = SQL & ",tb1.J104403 as tb1_J104403"
        SQL = SQL & ",tb1.J104404 as tb1_J104404"
        SQL = SQL & ",tb1.J104405 as tb1_J104405"
        SQL = SQL & ",tb1.J104406 as tb1_J104406"
        SQL = SQL & ",tb1.J104407 as tb1_J104407"
        SQL = SQL & ",tb1.J104408 as tb1_J104408"
        SQL = SQL & ",tb1.J104409 as tb1_J104409"
        SQL = SQL & ",tb1.J104501 as tb1_J104501"
        SQL = SQL & ",tb1.J104502 as tb1_J104502"
        SQL = SQL & ",tb1.J104503 as tb1_J104503"
        SQL = SQL & ",tb1.J104504 as tb1_J104504"
        SQL = SQL & ",tb1.J104505 as tb1_J104505"
        SQL = SQL & ",tb1.J104506 as tb1_J104506"
        SQL = SQL & ",tb1.J104507 as tb1_J104507"
        SQL = SQL & ",tb1.J104508 as tb1_J104508"
        SQL = SQL & ",tb1.J104509 as tb1_J104509"

        ' Work-table columns used as the source of the slot values.
        SQL = SQL & ",tb2.DIV as tb2_DIV"
        SQL = SQL & ",tb2.J0001 as tb2_J0001"
        SQL = SQL & ",tb2.J0002 as tb2_J0002"
        SQL = SQL & ",tb2.J0003 as tb2_J0003"
        SQL = SQL & ",tb2.J0004 as tb2_J0004"
        SQL = SQL & ",tb2.J0040 as tb2_J0040"
        SQL = SQL & ",tb2.J0041 as tb2_J0041"
        SQL = SQL & ",tb2.J0044 as tb2_J0044"
        SQL = SQL & " from JISY07021 as tb1"
        ' The inner join drops JISY07021 rows that have no work row and yields one result row per
        ' matching work row. TUKI is not part of the match.
        SQL = SQL & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        '20200918 抽出条件修正 START
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
        & "  and  tb1.TCD =  " + PrefectureNumber.ToString() & "" _
        & "  and  ((tb1.HCD =  " + InsurerNumber.ToString() + "" _
        & "  and   " + gikbn1.ToString() + " = 0)" _
        & " or ( " _
        & "(select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
        & " and   " + gikbn1.ToString() + "= 1))" _
        & " and  tb1.NENDO = tb2.NENDO " _
        & " and  tb1.TCD = tb2.TCD " _
        & " and  tb1.HCD = tb2.HCD " _
        & " and  tb1.DIV = 00 and tb2.DIV <= 9"
        '20200918 抽出条件修正 END

        Try
            ' The WHERE adds tb2.DIV <= 9, so work rows ranked 10 or above are never copied,
            ' because only slot columns 01–09 exist.
            rs1 = _database.ExecuteSql2(SQL)

            If rs1.HasRows = True Then
                Do While rs1.Read() = True
                    ' This is an implicit conversion under Option Strict Off; a NULL J0041 makes
                    ' it throw, and the Catch wraps and rethrows that error.
                    decWork = rs1.Item("tb2_J0041")
                    ' The rate is rounded once here, and the same rounded value is both stored and
                    ' used in the product below.
                    decRate = _common.Round(rs1.Item("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    'Update処理
                    SQL2 = "UPDATE JISY07021 SET "
                    SQL2 = SQL2 & " NENDO =  '" & SqlText(rs1.Item("tb1_NENDO")) & "'"
                    SQL2 = SQL2 & ",TCD =  " & rs1.Item("tb1_TCD") & ""
                    SQL2 = SQL2 & ",HCD =  " & rs1.Item("tb1_HCD") & ""
                    SQL2 = SQL2 & ",DIV =  " & rs1.Item("tb1_DIV") & ""
                    SQL2 = SQL2 & ",CHKKEY =  '" & SqlText(rs1.Item("tb1_CHKKEY")) & "'"

                    ' The slot suffix comes from ToString("d2"), which pads to two digits, so DIV
                    ' 3 targets J100103 … J104503.
                    intDiv = rs1.Item("tb2_DIV")
                    SQL2 = SQL2 & ",J1001" & intDiv.ToString("d2") & "='" & SqlText(rs1.Item("tb2_J0001")) & "'"
                    SQL2 = SQL2 & ",J1002" & intDiv.ToString("d2") & "='" & SqlText(rs1.Item("tb2_J0002")) & "'"
                    SQL2 = SQL2 & ",J1003" & intDiv.ToString("d2") & "='" & SqlText(rs1.Item("tb2_J0003")) & "'"
                    SQL2 = SQL2 & ",J1004" & intDiv.ToString("d2") & "='" & SqlText(rs1.Item("tb2_J0004")) & "'"
                    SQL2 = SQL2 & ",J1040" & intDiv.ToString("d2") & "='" & SqlText(rs1.Item("tb2_J0040")) & "'"
                    ' Example: a J0041 of 1200 and a rounded rate of 0.25 store 1200 in J104103
                    ' and 0.25 in J104403, and pass 300.00 to the rounding for J104503.
                    SQL2 = SQL2 & ",J1041" & intDiv.ToString("d2") & "=" & decWork
                    SQL2 = SQL2 & ",J1044" & intDiv.ToString("d2") & "=" & decRate
                    ' Amount times rounded rate, passed through _common.Round(…, 0, enmRoundType.ROUND_DOWN). Its
                    ' arguments differ from those used for the rate.
                    SQL2 = SQL2 & ",J1045" & intDiv.ToString("d2") & "=" & _common.Round(decWork * decRate, 0, enmRoundType.ROUND_DOWN)

                    ' PKSEQ is the JISY07021 row's key, so repeated updates for the same row each
                    ' touch only their own slot's columns plus the unchanged key columns.
                    SQL2 = SQL2 & " where PKSEQ = " & rs1.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL2)
                Loop
            End If
            ' Reached even when the join produced no rows, in which case the slots keep whatever
            ' J06021更12 or earlier runs left.
            J06021更13 = True

        Catch ex As Exception
            ' Rethrown with the method name prefixed and the original exception kept as the inner
            ' one.
            Throw New Exception("J06021更13 " & ex.Message, ex)
        Finally
            If rs1 IsNot Nothing Then rs1.Dispose()
        End Try

    End Function


#End Region

End Class
