' Ranks the rows of the work table JISY07WK and copies them into numbered column slots of
' JISY07011, using ODBC SQL text built by string concatenation. J06011更ST numbers the rows 1, 2,
' 3… within each TCD/HCD run by descending J0041. J06011更12 blanks all nine slot sets of the
' selected JISY07011 rows. J06011更13 joins the two tables and writes each work row into the slot
' whose two-digit suffix is that row's DIV. Both 12 and 13 choose rows the same way, from
' FiscalYear, PrefectureNumber, InsurerNumber and gikbn1, and touch only rows with DIV 0. Each
' method reads with ExecuteSql2 and issues one UPDATE through ExecuteSql per row read.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Doubles each single quote in a string so it can sit inside a '...' SQL literal, e.g. O'Neil
    ''' becomes O''Neil. Any value that is not a String, such as a number or DBNull, is returned
    ''' unchanged and is later turned into text by the &amp; operator.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As Object) As Object
        If TypeOf value Is String Then
            Return DirectCast(value, String).Replace("'", "''")
        End If
        Return value
    End Function

    ''' <summary>
    ''' Writes a rank into DIV for every JISY07WK row, restarting the count at 1 whenever TCD or HCD
    ''' differs from the previous row read. It returns True once all updates are done; any failure
    ''' is rethrown wrapped, so callers never see False.
    ''' </summary>
    Public Function J06011更ST() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SqlStr1, SqlStr2 As String
        ' Key of the previous row. Starting at 0 makes the first row a group start; if that row's
        ' TCD and HCD are both 0, the Else branch still gives 0 + 1 = 1.
        Dim chk_tcd As Integer = 0
        Dim chk_hcd As Integer = 0

        Dim wkDiv As Integer = 0

        ''# 更新する前にＳＴのセット

        ''# SELECT句の作成
        SqlStr1 = "select "
        SqlStr1 = SqlStr1 & " tb1.NENDO as tb1_NENDO"
        SqlStr1 = SqlStr1 & ",tb1.TUKI as tb1_TUKI"
        SqlStr1 = SqlStr1 & ",tb1.TCD as tb1_TCD"
        SqlStr1 = SqlStr1 & ",tb1.HCD as tb1_HCD"
        SqlStr1 = SqlStr1 & ",tb1.DIV as tb1_DIV"
        SqlStr1 = SqlStr1 & ",tb1.CHKKEY as tb1_CHKKEY"
        SqlStr1 = SqlStr1 & ",tb1.J0001 as tb1_J0001"
        SqlStr1 = SqlStr1 & ",tb1.J0002 as tb1_J0002"
        SqlStr1 = SqlStr1 & ",tb1.J0003 as tb1_J0003"
        SqlStr1 = SqlStr1 & ",tb1.J0004 as tb1_J0004"
        SqlStr1 = SqlStr1 & ",tb1.J0040 as tb1_J0040"
        SqlStr1 = SqlStr1 & ",tb1.J0041 as tb1_J0041"
        SqlStr1 = SqlStr1 & ",tb1.J0042 as tb1_J0042"
        SqlStr1 = SqlStr1 & ",tb1.J0044 as tb1_J0044"
        SqlStr1 = SqlStr1 & ",tb1.J0045 as tb1_J0045"

        SqlStr1 = SqlStr1 & " from JISY07WK as tb1"
        ' The sort decides the ranks: within a run the highest J0041 gets DIV 1, and J0001 orders
        ' rows with equal J0041. A group is a run of consecutive rows with equal TCD and HCD, and
        ' only HCD is in the sort.
        SqlStr1 = SqlStr1 & " order by tb1.HCD,tb1.J0041 desc,tb1.J0001;"

        Try
            rs = _database.ExecuteSql2(SqlStr1)
            ' With no rows, nothing is updated and the method still returns True.
            If rs.HasRows Then
                While rs.Read()
                    ' Example: rows (TCD 13, HCD 5, J0041 300), (13, 5, 200) and (13, 6, 900) get
                    ' DIV 1, 2 and 1. The third restarts because HCD changed.
                    If chk_tcd <> rs("tb1_TCD") _
                       Or chk_hcd <> rs("tb1_HCD") Then
                        chk_tcd = rs("tb1_TCD")
                        chk_hcd = rs("tb1_HCD")

                        wkDiv = 1
                    Else
                        wkDiv = wkDiv + 1
                    End If

                    SqlStr2 = "UPDATE JISY07WK SET "
                    SqlStr2 = SqlStr2 & " DIV =  " & wkDiv
                    ' CHKKEY picks the row to update, and its value is quoted and escaped; wkDiv
                    ' is an Integer and goes in unquoted. Each UPDATE runs while the reader over
                    ' the same table is still open.
                    SqlStr2 += " where CHKKEY ='" & QuoteSqlText(rs("tb1_CHKKEY")) & "';"
                    _database.ExecuteSql(SqlStr2)

                End While
            End If
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as InnerException;
            ' the Finally block still disposes the reader.
            Throw New Exception("J06011更ST " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Resets the nine slot sets of the selected JISY07011 rows, for suffixes 01 to 09. The text
    ''' slots J1001xx–J1004xx and J1040xx become empty strings, and the numeric slots J1041xx,
    ''' J1044xx and J1045xx become 0. J06011更13 fills these same slots, so if this runs first, a
    ''' slot with no matching work row stays blank or zero.
    ''' </summary>
    Public Function J06011更12(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SqlStr1, SqlStr2 As String


        ''# SELECT句の作成
        SqlStr1 = "select "
        ' PKSEQ is the key that each UPDATE below targets.
        SqlStr1 += " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr1 += ",tb1.NENDO as tb1_NENDO"
        SqlStr1 += ",tb1.TUKI as tb1_TUKI"
        SqlStr1 += ",tb1.TCD as tb1_TCD"
        SqlStr1 += ",tb1.HCD as tb1_HCD"
        SqlStr1 += ",tb1.DIV as tb1_DIV"
        SqlStr1 += ",tb1.CHKKEY as tb1_CHKKEY"
        SqlStr1 += ",tb1.J100101 as tb1_J100101"
        SqlStr1 += ",tb1.J100102 as tb1_J100102"
        SqlStr1 += ",tb1.J100103 as tb1_J100103"
        SqlStr1 += ",tb1.J100104 as tb1_J100104"
        SqlStr1 += ",tb1.J100105 as tb1_J100105"
        SqlStr1 += ",tb1.J100106 as tb1_J100106"
        SqlStr1 += ",tb1.J100107 as tb1_J100107"
        SqlStr1 += ",tb1.J100108 as tb1_J100108"
        SqlStr1 += ",tb1.J100109 as tb1_J100109"
        SqlStr1 += ",tb1.J100201 as tb1_J100201"
        SqlStr1 += ",tb1.J100202 as tb1_J100202"
        SqlStr1 += ",tb1.J100203 as tb1_J100203"
        SqlStr1 += ",tb1.J100204 as tb1_J100204"
        SqlStr1 += ",tb1.J100205 as tb1_J100205"
        SqlStr1 += ",tb1.J100206 as tb1_J100206"
        SqlStr1 += ",tb1.J100207 as tb1_J100207"
        SqlStr1 += ",tb1.J100208 as tb1_J100208"
        SqlStr1 += ",tb1.J100209 as tb1_J100209"
        SqlStr1 += ",tb1.J100301 as tb1_J100301"
        SqlStr1 += ",tb1.J100302 as tb1_J100302"
        SqlStr1 += ",tb1.J100303 as tb1_J100303"
        SqlStr1 += ",tb1.J100304 as tb1_J100304"
        SqlStr1 += ",tb1.J100305 as tb1_J100305"
        SqlStr1 += ",tb1.J100306 as tb1_J100306"
        SqlStr1 += ",tb1.J100307 as tb1_J100307"
        SqlStr1 += ",tb1.J100308 as tb1_J100308"
        SqlStr1 += ",tb1.J100309 as tb1_J100309"
        SqlStr1 += ",tb1.J100401 as tb1_J100401"
        SqlStr1 += ",tb1.J100402 as tb1_J100402"
        SqlStr1 += ",tb1.J100403 as tb1_J100403"
        SqlStr1 += ",tb1.J100404 as tb1_J100404"
        SqlStr1 += ",tb1.J100405 as tb1_J100405"
        SqlStr1 += ",tb1.J100406 as tb1_J100406"
        SqlStr1 += ",tb1.J100407 as tb1_J100407"
        SqlStr1 += ",tb1.J100408 as tb1_J100408"
        SqlStr1 += ",tb1.J100409 as tb1_J100409"
        SqlStr1 += ",tb1.J104001 as tb1_J104001"
        SqlStr1 += ",tb1.J104002 as tb1_J104002"
        SqlStr1 += ",tb1.J104003 as tb1_J104003"
        SqlStr1 += ",tb1.J104004 as tb1_J104004"
        SqlStr1 += ",tb1.J104005 as tb1_J104005"
        SqlStr1 += ",tb1.J104006 as tb1_J104006"
        SqlStr1 += ",tb1.J104007 as tb1_J104007"
        SqlStr1 += ",tb1.J104008 as tb1_J104008"
        SqlStr1 += ",tb1.J104009 as tb1_J104009"
        SqlStr1 += ",tb1.J104101 as tb1_J104101"
        SqlStr1 += ",tb1.J104102 as tb1_J104102"
        SqlStr1 += ",tb1.J104103 as tb1_J104103"
        SqlStr1 += ",tb1.J104104 as tb1_J104104"
        SqlStr1 += ",tb1.J104105 as tb1_J104105"
        SqlStr1 += ",tb1.J104106 as tb1_J104106"
        SqlStr1 += ",tb1.J104107 as tb1_J104107"
        SqlStr1 += ",tb1.J104108 as tb1_J104108"
        SqlStr1 += ",tb1.J104109 as tb1_J104109"
        SqlStr1 += ",tb1.J104401 as tb1_J104401"
        SqlStr1 += ",tb1.J104402 as tb1_J104402"
        SqlStr1 += ",tb1.J104403 as tb1_J104403"
        SqlStr1 += ",tb1.J104404 as tb1_J104404"
        SqlStr1 += ",tb1.J104405 as tb1_J104405"
        SqlStr1 += ",tb1.J104406 as tb1_J104406"
        SqlStr1 += ",tb1.J104407 as tb1_J104407"
        SqlStr1 += ",tb1.J104408 as tb1_J104408"
        SqlStr1 += ",tb1.J104409 as tb1_J104409"
        SqlStr1 += ",tb1.J104501 as tb1_J104501"
        SqlStr1 += ",tb1.J104502 as tb1_J104502"
        SqlStr1 += ",tb1.J104503 as tb1_J104503"
        SqlStr1 += ",tb1.J104504 as tb1_J104504"
        SqlStr1 += ",tb1.J104505 as tb1_J104505"
        SqlStr1 += ",tb1.J104506 as tb1_J104506"
        SqlStr1 += ",tb1.J104507 as tb1_J104507"
        SqlStr1 += ",tb1.J104508 as tb1_J104508"
        SqlStr1 += ",tb1.J104509 as tb1_J104509"

        SqlStr1 += " from JISY07011 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are compared as bare numbers.
        SqlStr1 += "  where tb1.NENDO ="
        SqlStr1 += "  '" & FiscalYear & "'"

        SqlStr1 += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 switches between two row sets inside the SQL itself. With 0, only the insurer
        ' InsurerNumber matches. With 1, every HCD whose 保険者マスタ row for the same TCD has SEL = 1
        ' matches. Any other value makes both branches false, so no row is selected.
        SqlStr1 += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        SqlStr1 += "  and   " & gikbn1.ToString & " = 0)"  ''広域で保健者が表示されている場合 且つ　広域が選択された場合
        SqlStr1 += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        SqlStr1 += " and  HCD = tb1.HCD)  = 1 "                          ''広域で保健者が表示されている場合 且つ　保健者が選択された場合
        SqlStr1 += " and   " & gikbn1.ToString & "= 1))"

        ' Only rows whose DIV is zero are touched; 00 is read as the numeric literal 0.
        SqlStr1 += "  and  tb1.DIV = 00 "

        Try
            rs = _database.ExecuteSql2(SqlStr1)
            ' When the selection is empty, no UPDATE is issued and the method returns True.
            If rs.HasRows Then
                While rs.Read()
                    SqlStr2 = "UPDATE JISY07011 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so they stay the same; the effect of the statement is the slot reset that
                    ' follows.
                    SqlStr2 += " NENDO =  " & "'" & QuoteSqlText(rs("tb1_NENDO")) & "'"
                    SqlStr2 += ",TCD = " & " " & rs("tb1_TCD")
                    SqlStr2 += ",HCD = " & " " & rs("tb1_HCD")
                    SqlStr2 += ",DIV = " & " " & rs("tb1_DIV")
                    SqlStr2 += ",CHKKEY =  " & "'" & QuoteSqlText(rs("tb1_CHKKEY")) & "'"


                    ' Text slots are set to the empty string literal, not to NULL.
                    SqlStr2 += ",J100101 = " & " ''"
                    SqlStr2 += ",J100102 = " & " ''"
                    SqlStr2 += ",J100103 = " & " ''"
                    SqlStr2 += ",J100104 = " & " ''"
                    SqlStr2 += ",J100105 = " & " ''"
                    SqlStr2 += ",J100106 = " & " ''"
                    SqlStr2 += ",J100107 = " & " ''"
                    SqlStr2 += ",J100108 = " & " ''"
                    SqlStr2 += ",J100109 = " & " ''"
                    SqlStr2 += ",J100201 = " & " ''"
                    SqlStr2 += ",J100202 = " & " ''"
                    SqlStr2 += ",J100203 = " & " ''"
                    SqlStr2 += ",J100204 = " & " ''"
                    SqlStr2 += ",J100205 = " & " ''"
                    SqlStr2 += ",J100206 = " & " ''"
                    SqlStr2 += ",J100207 = " & " ''"
                    SqlStr2 += ",J100208 = " & " ''"
                    SqlStr2 += ",J100209 = " & " ''"
                    SqlStr2 += ",J100301 = " & " ''"
                    SqlStr2 += ",J100302 = " & " ''"
                    SqlStr2 += ",J100303 = " & " ''"
                    SqlStr2 += ",J100304 = " & " ''"
                    SqlStr2 += ",J100305 = " & " ''"
                    SqlStr2 += ",J100306 = " & " ''"
                    SqlStr2 += ",J100307 = " & " ''"
                    SqlStr2 += ",J100308 = " & " ''"
                    SqlStr2 += ",J100309 = " & " ''"
                    SqlStr2 += ",J100401 = " & " ''"
                    SqlStr2 += ",J100402 = " & " ''"
                    SqlStr2 += ",J100403 = " & " ''"
                    SqlStr2 += ",J100404 = " & " ''"
                    SqlStr2 += ",J100405 = " & " ''"
                    SqlStr2 += ",J100406 = " & " ''"
                    SqlStr2 += ",J100407 = " & " ''"
                    SqlStr2 += ",J100408 = " & " ''"
                    SqlStr2 += ",J100409 = " & " ''"
                    SqlStr2 += ",J104001 = " & " ''"
                    SqlStr2 += ",J104002 = " & " ''"
                    SqlStr2 += ",J104003 = " & " ''"
                    SqlStr2 += ",J104004 = " & " ''"
                    SqlStr2 += ",J104005 = " & " ''"
                    SqlStr2 += ",J104006 = " & " ''"
                    SqlStr2 += ",J104007 = " & " ''"
                    SqlStr2 += ",J104008 = " & " ''"
                    SqlStr2 += ",J104009 = " & " ''"
                    ' Numeric slots from J1041 onward are set to 0.
                    SqlStr2 += ",J104101 = " & " " & "0"
                    SqlStr2 += ",J104102 = " & " " & "0"
                    SqlStr2 += ",J104103 = " & " " & "0"
                    SqlStr2 += ",J104104 = " & " " & "0"
                    SqlStr2 += ",J104105 = " & " " & "0"
                    SqlStr2 += ",J104106 = " & " " & "0"
                    SqlStr2 += ",J104107 = " & " " & "0"
                    SqlStr2 += ",J104108 = " & " " & "0"
                    SqlStr2 += ",J104109 = " & " " & "0"
                    SqlStr2 += ",J104401 = " & " " & "0"
                    SqlStr2 += ",J104402 = " & " " & "0"
                    SqlStr2 += ",J104403 = " & " " & "0"
                    SqlStr2 += ",J104404 = " & " " & "0"
                    SqlStr2 += ",J104405 = " & " " & "0"
                    SqlStr2 += ",J104406 = " & " " & "0"
                    SqlStr2 += ",J104407 = " & " " & "0"
                    SqlStr2 += ",J104408 = " & " " & "0"
                    SqlStr2 += ",J104409 = " & " " & "0"
                    SqlStr2 += ",J104501 = " & " " & "0"
                    SqlStr2 += ",J104502 = " & " " & "0"
                    SqlStr2 += ",J104503 = " & " " & "0"
                    SqlStr2 += ",J104504 = " & " " & "0"
                    SqlStr2 += ",J104505 = " & " " & "0"
                    SqlStr2 += ",J104506 = " & " " & "0"
                    SqlStr2 += ",J104507 = " & " " & "0"
                    SqlStr2 += ",J104508 = " & " " & "0"
                    SqlStr2 += ",J104509 = " & " " & "0"

                    ' PKSEQ goes in unquoted, as a number.
                    SqlStr2 += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SqlStr2)
                End While
            End If
            rtn = True
        Catch ex As Exception
            Throw New Exception("J06011更12 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Fills the slots of each selected JISY07011 row from the JISY07WK rows with the same NENDO,
    ''' TCD and HCD. A row with k matching work rows is updated k times. Each update writes only the
    ''' slot set named by that work row's DIV, so the ranks from J06011更ST spread the work rows
    ''' across suffixes 01 to 09.
    ''' </summary>
    Public Function J06011更13(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SqlStr1, SqlStr2 As String

        ' These hold the two factors of J1045xx; Decimal keeps their product exact until it is
        ' rounded.
        Dim wkJ0041 As Decimal
        Dim wkJ0044 As Decimal

        ''# SELECT句の作成
        SqlStr1 = "select "
        SqlStr1 += " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr1 += ",tb1.NENDO as tb1_NENDO"
        SqlStr1 += ",tb1.TUKI as tb1_TUKI"
        SqlStr1 += ",tb1.TCD as tb1_TCD"
        SqlStr1 += ",tb1.HCD as tb1_HCD"
        SqlStr1 += ",tb1.DIV as tb1_DIV"

        SqlStr1 += ",tb1.CHKKEY as tb1_CHKKEY"
        SqlStr1 += ",tb1.J100101 as tb1_J100101"
        SqlStr1 += ",tb1.J100102 as tb1_J100102"
        SqlStr1 += ",tb1.J100103 as tb1_J100103"
        SqlStr1 += ",tb1.J100104 as tb1_J100104"
        SqlStr1 += ",tb1.J100105 as tb1_J100105"
        SqlStr1 += ",tb1.J100106 as tb1_J100106"
        SqlStr1 += ",tb1.J100107 as tb1_J100107"
        SqlStr1 += ",tb1.J100108 as tb1_J100108"
        SqlStr1 += ",tb1.J100109 as tb1_J100109"
        SqlStr1 += ",tb1.J100201 as tb1_J100201"
        SqlStr1 += ",tb1.J100202 as tb1_J100202"
        SqlStr1 += ",tb1.J100203 as tb1_J100203"
        SqlStr1 += ",tb1.J100204 as tb1_J100204"
        SqlStr1 += ",tb1.J100205 as tb1_J100205"
        SqlStr1 += ",tb1.J100206 as tb1_J100206"
        SqlStr1 += ",tb1.J100207 as tb1_J100207"
        SqlStr1 += ",tb1.J100208 as tb1_J100208"
        SqlStr1 += ",tb1.J100209 as tb1_J100209"
        SqlStr1 += ",tb1.J100301 as tb1_J100301"
        SqlStr1 += ",tb1.J100302 as tb1_J100302"
        SqlStr1 += ",tb1.J100303 as tb1_J100303"
        SqlStr1 += ",tb1.J100304 as tb1_J100304"
        SqlStr1 += ",tb1.J100305 as tb1_J100305"
        SqlStr1 += ",tb1.J100306 as tb1_J100306"
        SqlStr1 += ",tb1.J100307 as tb1_J100307"
        SqlStr1 += ",tb1.J100308 as tb1_J100308"
        SqlStr1 += ",tb1.J100309 as tb1_J100309"
        SqlStr1 += ",tb1.J100401 as tb1_J100401"
        SqlStr1 += ",tb1.J100402 as tb1_J100402"
        SqlStr1 += ",tb1.J100403 as tb1_J100403"
        SqlStr1 += ",tb1.J100404 as tb1_J100404"
        SqlStr1 += ",tb1.J100405 as tb1_J100405"
        SqlStr1 += ",tb1.J100406 as tb1_J100406"
        SqlStr1 += ",tb1.J100407 as tb1_J100407"
        SqlStr1 += ",tb1.J100408 as tb1_J100408"
        SqlStr1 += ",tb1.J100409 as tb1_J100409"
        SqlStr1 += ",tb1.J104001 as tb1_J104001"
        SqlStr1 += ",tb1.J104002 as tb1_J104002"
        SqlStr1 += ",tb1.J104003 as tb1_J104003"
        SqlStr1 += ",tb1.J104004 as tb1_J104004"
        SqlStr1 += ",tb1.J104005 as tb1_J104005"
        SqlStr1 += ",tb1.J104006 as tb1_J104006"
        SqlStr1 += ",tb1.J104007 as tb1_J104007"
        SqlStr1 += ",tb1.J104008 as tb1_J104008"
        SqlStr1 += ",tb1.J104009 as tb1_J104009"
        SqlStr1 += ",tb1.J104101 as tb1_J104101"
        SqlStr1 += ",tb1.J104102 as tb1_J104102"
        SqlStr1 += ",tb1.J104103 as tb1_J104103"
        SqlStr1 += ",tb1.J104104 as tb1_J104104"
        SqlStr1 += ",tb1.J104105 as tb1_J104105"
        SqlStr1 += ",tb1.J104106 as tb1_J104106"
        SqlStr1 += ",tb1.J104107 as tb1_J104107"
        SqlStr1 += ",tb1.J104108 as tb1_J104108"
        SqlStr1 += ",tb1.J104109 as tb1_J104109"

        SqlStr1 += ",tb1.J104401 as tb1_J104401"
        SqlStr1 += ",tb1.J104402 as tb1_J104402"
        SqlStr1 += ",tb1.J104403 as tb1_J104403"
        SqlStr1 += ",tb1.J104404 as tb1_J104404"
        SqlStr1 += ",tb1.J104405 as tb1_J104405"
        SqlStr1 += ",tb1.J104406 as tb1_J104406"
        SqlStr1 += ",tb1.J104407 as tb1_J104407"
        SqlStr1 += ",tb1.J104408 as tb1_J104408"
        SqlStr1 += ",tb1.J104409 as tb1_J104409"
        SqlStr1 += ",tb1.J104501 as tb1_J104501"
        SqlStr1 += ",tb1.J104502 as tb1_J104502"
        SqlStr1 += ",tb1.J104503 as tb1_J104503"
        SqlStr1 += ",tb1.J104504 as tb1_J104504"
        SqlStr1 += ",tb1.J104505 as tb1_J104505"
        SqlStr1 += ",tb1.J104506 as tb1_J104506"
        SqlStr1 += ",tb1.J104507 as tb1_J104507"
        SqlStr1 += ",tb1.J104508 as tb1_J104508"
        SqlStr1 += ",tb1.J104509 as tb1_J104509"

        ' The tb2 columns carry the values to copy, and tb2_DIV chooses the slot they go into.
        SqlStr1 += ",tb2.DIV as tb2_DIV"
        SqlStr1 += ",tb2.J0001 as tb2_J0001"
        SqlStr1 += ",tb2.J0002 as tb2_J0002"
        SqlStr1 += ",tb2.J0003 as tb2_J0003"
        SqlStr1 += ",tb2.J0004 as tb2_J0004"
        SqlStr1 += ",tb2.J0040 as tb2_J0040"
        SqlStr1 += ",tb2.J0041 as tb2_J0041"
        SqlStr1 += ",tb2.J0044 as tb2_J0044"

        SqlStr1 += " from JISY07011 as tb1"
        SqlStr1 += " inner join JISY07WK as tb2 on"
        SqlStr1 += " tb1.NENDO = " & " tb2.NENDO and"
        SqlStr1 += " tb1.TCD = " & " tb2.TCD and"
        SqlStr1 += " tb1.HCD = " & " tb2.HCD"

        SqlStr1 += "  where tb1.NENDO ="
        SqlStr1 += "  '" & FiscalYear & "'"

        SqlStr1 += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        SqlStr1 += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        SqlStr1 += "  and   " & gikbn1.ToString & " = 0)"  ''広域で保健者が表示されている場合 且つ　広域が選択された場合
        SqlStr1 += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        SqlStr1 += " and  HCD = tb1.HCD)  = 1 "                          ''広域で保健者が表示されている場合 且つ　保健者が選択された場合
        SqlStr1 += " and   " & gikbn1.ToString & "= 1))"

        ' These repeat the join conditions and do not narrow the result further.
        SqlStr1 += " and  tb1.NENDO = tb2.NENDO "
        SqlStr1 += " and  tb1.TCD = tb2.TCD "
        SqlStr1 += " and  tb1.HCD = tb2.HCD "

        ' As in J06011更12, only JISY07011 rows with DIV zero are filled.
        SqlStr1 += " and  tb1.DIV = 00 "
        ' This keeps the suffix within the nine slot sets 01–09; work rows ranked 10 or later are
        ' not copied anywhere.
        SqlStr1 += "and tb2.DIV <= 9"

        Try
            rs = _database.ExecuteSql2(SqlStr1)
            If rs.HasRows Then
                While rs.Read()
                    ' With Option Strict off, the field is converted to Decimal implicitly; a
                    ' DBNull here fails the conversion and surfaces as the wrapped exception
                    ' below. J0044 is then rounded to four decimal places before any use.
                    wkJ0041 = rs("tb2_J0041")
                    '相対指数の新計算式
                    wkJ0044 = _common.Round(rs("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    SqlStr2 = "UPDATE JISY07011 SET "
                    SqlStr2 += " NENDO =  " & "'" & QuoteSqlText(rs("tb1_NENDO")) & "'"
                    SqlStr2 += ",TCD = " & " " & rs("tb1_TCD")
                    SqlStr2 += ",HCD = " & " " & rs("tb1_HCD")
                    SqlStr2 += ",DIV = " & " " & rs("tb1_DIV")
                    SqlStr2 += ",CHKKEY =  " & "'" & QuoteSqlText(rs("tb1_CHKKEY")) & "'"

                    ' The work row's rank picks the column suffix: ToString("d2") pads it to two
                    ' digits, so DIV 3 gives J100103, J100203 and so on.
                    Dim wkDiv As Integer = rs("tb2_DIV")

                    ' Text values are quoted and escaped; the three numeric slots that follow are
                    ' written unquoted.
                    SqlStr2 += ",J1001" & wkDiv.ToString("d2") & "=" & "'" & QuoteSqlText(rs("tb2_J0001")) & "'"
                    SqlStr2 += ",J1002" & wkDiv.ToString("d2") & "=" & "'" & QuoteSqlText(rs("tb2_J0002")) & "'"
                    SqlStr2 += ",J1003" & wkDiv.ToString("d2") & "=" & "'" & QuoteSqlText(rs("tb2_J0003")) & "'"
                    SqlStr2 += ",J1004" & wkDiv.ToString("d2") & "=" & "'" & QuoteSqlText(rs("tb2_J0004")) & "'"
                    SqlStr2 += ",J1040" & wkDiv.ToString("d2") & "=" & "'" & QuoteSqlText(rs("tb2_J0040")) & "'"
                    SqlStr2 += ",J1041" & wkDiv.ToString("d2") & "=" & wkJ0041
                    SqlStr2 += ",J1044" & wkDiv.ToString("d2") & "=" & wkJ0044
                    ' J1045xx uses the already rounded J0044, not the raw value. For example,
                    ' J0041 = 1234 with J0044 = 0.87654 gives J1044xx from rounding to four
                    ' places; with 0.8765, the product 1081.601 is then rounded at 0 places with
                    ' ROUND_DOWN.
                    SqlStr2 += ",J1045" & wkDiv.ToString("d2") & "=" & _common.Round((wkJ0041 * wkJ0044), 0, enmRoundType.ROUND_DOWN)

                    ' Targets one JISY07011 row by PKSEQ; the next work row of the same group
                    ' updates that row again under another suffix.
                    SqlStr2 += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SqlStr2)
                End While
            End If
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException; the
            ' reader is disposed in Finally either way.
            Throw New Exception("J06011更13 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        Return rtn
    End Function

End Class
