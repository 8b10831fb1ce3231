' Two batch steps scoped by FiscalYear, PrefectureNumber and either one insurer or every insurer
' flagged SEL = 1 in 保険者マスタ. J06011更41 empties the JISY07WK work table and refills it from
' JISY08F41. Each copied row gets a difference: its own J0011 − J0014 plus that of a paired row
' whose DIV is 18 higher. J06011更42 blanks or zeroes a fixed block of amount columns on the DIV 00
' rows of JISY07012. Both open a reader with ExecuteSql2, issue one statement per row through
' ExecuteSql, and dispose the reader in Finally. Option Strict Off allows the late-bound
' arithmetic on reader values.
Option Strict Off
Option Explicit On

Imports System.Data.SqlTypes
Imports System.Data.Odbc
Imports System
Partial Public Class ClsKousinJ

    '***********************************************************************
    '   差額更新。
    '
    '   NENDO  　年度
    '   TCD　　　都道府県番号
    '   HCD　　　保健者番号
    '
    Public Function J06011更41(ByVal gikbn1 As Integer) As Boolean
        ' dc stays Nothing until the select succeeds, so the Finally block can test it before
        ' disposing.
        Dim dc As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim rtn As Boolean = False

        ' The work table is cleared before anything is read, so it ends up holding only this run's
        ' rows; it stays empty even when the select finds nothing.
        _database.ExecuteSql("Delete From JISY07WK")

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        strSQL &= ",tb1.J0002 as tb1_J0002"
        strSQL &= ",tb1.J0003 as tb1_J0003"
        strSQL &= ",tb1.J0004 as tb1_J0004"
        strSQL &= ",tb1.J0010 as tb1_J0010"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0014 as tb1_J0014"
        strSQL &= ",tb1.J0017 as tb1_J0017"
        strSQL &= " from JISY08F41 as tb1"
        strSQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        strSQL &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 = 0 limits rows to InsurerNumber, and gikbn1 = 1 takes every insurer whose master
        ' SEL is 1. Any other value fails both branches, so no rows are selected and the method
        ' still returns True.
        strSQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Rows with an empty J0010 are left out, and so are rows where it is null, because a null
        ' comparison is not true in SQL.
        strSQL &= "  and  tb1.J0010<>''"
        strSQL &= "  and  tb1.HCD between 300 and 887"
        strSQL &= "  and  tb1.DIV between 01 and 18"
        ' A row qualifies if its own J0011 is nonzero or its paired row's J0011 is nonzero. The
        ' paired row has the same NENDO, TCD and HCD and DIV + 18, so DIV 03 pairs with DIV 21. If
        ' there is no paired row, the subquery yields null and only the first test can admit the
        ' row.
        strSQL &= "  and  (tb1.J0011<>0 "
        strSQL &= " or  ( "
        strSQL &= "(select J0011 from JISY08F41"
        strSQL &= " where  NENDO = tb1.NENDO"
        strSQL &= "  and  TCD = tb1.TCD"
        strSQL &= "  and  HCD = tb1.HCD"
        strSQL &= "  and  DIV = tb1.DIV+18) <>0)"
        strSQL &= ") "
        Try
            dc = _database.ExecuteSql2(strSQL)

            If dc.HasRows Then
                While dc.Read

                    strSQL = "insert into JISY07WK("
                    strSQL &= "  NENDO"
                    strSQL &= " ,TUKI"
                    strSQL &= " ,TCD"
                    strSQL &= " ,HCD"
                    strSQL &= " ,DIV"
                    strSQL &= " ,CHKKEY"
                    strSQL &= " ,J0001"
                    strSQL &= " ,J0002"
                    strSQL &= " ,J0003"
                    strSQL &= " ,J0004"
                    strSQL &= " ,J0040"
                    strSQL &= " ,J0041"
                    strSQL &= " ,J0042"
                    strSQL &= " ,J0044"
                    strSQL &= " ,J0045"
                    strSQL &= ")"
                    strSQL &= " values("
                    strSQL += " '" & EscapeSqlText(dc("tb1_NENDO")) & "'"
                    ' A null TUKI is written as SQL null rather than a quoted string; every other
                    ' text column is always quoted.
                    strSQL += "," & IIf(IsDBNull(dc("tb1_TUKI")), "null", "'" & EscapeSqlText(dc("tb1_TUKI")) & "'")
                    ' TCD and HCD are written unquoted, as numbers, matching how the select
                    ' compares them.
                    strSQL &= "," & dc("tb1_TCD").ToString
                    strSQL &= "," & dc("tb1_HCD").ToString
                    strSQL += ",'" & EscapeSqlText(dc("tb1_DIV")) & "'"
                    strSQL += ",'" & EscapeSqlText(dc("tb1_CHKKEY")) & "'"
                    strSQL += ",'" & EscapeSqlText(dc("tb1_J0001")) & "'"
                    strSQL += ",'" & EscapeSqlText(dc("tb1_J0002")) & "'"
                    strSQL += ",'" & EscapeSqlText(dc("tb1_J0003")) & "'"
                    strSQL += ",'" & EscapeSqlText(dc("tb1_J0004")) & "'"
                    ' Values are matched to the column list by position, so J0010 lands in J0040.
                    ' If either list is reordered, the other must be reordered with it.
                    strSQL += ",'" & EscapeSqlText(dc("tb1_J0010")) & "'"
                    ' Goes into J0041: this row's J0011 − J0014 plus the paired row's J0011-J0014
                    ' read through Refer2. The pair's DIV is this row's DIV plus 18, since + binds
                    ' tighter than &. For example, J0011 5000, J0014 1200 and a paired difference
                    ' of 300 give 4100.
                    strSQL += "," & (dc("tb1_J0011") - dc("tb1_J0014") + Refer2("JISY08F41", "J0011-J0014", "NENDO = '" & EscapeSqlText(dc("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dc("tb1_TCD") & " And " & "HCD" & " = " & dc("tb1_HCD") & " And " & "DIV" & " = " & dc("tb1_DIV") + 18, "") + 0) '国保料差額−後期　H19/11
                    ' J0042 and, two values later, J0045 are always stored as 0.
                    strSQL &= ",0"
                    ' J0017 goes into J0044 as a quoted value after the + 0 numeric coercion.
                    strSQL += ",'" & dc("tb1_J0017") + 0 & "'"
                    strSQL &= ",0"
                    strSQL &= ");"
                    ' Each source row produces exactly one insert, issued while the reader is
                    ' still open.
                    _database.ExecuteSql(strSQL)

                End While
            End If

            ' Only reached without an exception. Because every failure is rethrown, a caller sees
            ' either True or an exception, never False.
            rtn = True

        Catch ex As Exception
            ' The method name is put in front of the message so the failing step can be
            ' identified, and the original exception is kept as the inner exception.
            Throw New Exception("J06011更41 " & ex.Message, ex)

        Finally
            If dc IsNot Nothing Then dc.Dispose()
        End Try

        ' Assigning to the function name sets the return value.
        J06011更41 = rtn

    End Function

    '***********************************************************************
    '   限度額更新。
    '
    '   NENDO  　年度
    '   TCD　　　都道府県番号
    '   HCD　　　保健者番号
    '
    Public Function J06011更42(ByVal gikbn1 As Integer) As Boolean
        ' The same reader lifecycle as J06011更41: dc may still be Nothing when Finally runs.
        Dim dc As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim rtn As Boolean = False

        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J400101 as tb1_J400101"
        strSQL &= ",tb1.J400102 as tb1_J400102"
        strSQL &= ",tb1.J400103 as tb1_J400103"
        strSQL &= ",tb1.J400104 as tb1_J400104"
        strSQL &= ",tb1.J400105 as tb1_J400105"
        strSQL &= ",tb1.J400106 as tb1_J400106"
        strSQL &= ",tb1.J400107 as tb1_J400107"
        strSQL &= ",tb1.J400201 as tb1_J400201"
        strSQL &= ",tb1.J400202 as tb1_J400202"
        strSQL &= ",tb1.J400203 as tb1_J400203"
        strSQL &= ",tb1.J400204 as tb1_J400204"
        strSQL &= ",tb1.J400205 as tb1_J400205"
        strSQL &= ",tb1.J400206 as tb1_J400206"
        strSQL &= ",tb1.J400207 as tb1_J400207"
        strSQL &= ",tb1.J400301 as tb1_J400301"
        strSQL &= ",tb1.J400302 as tb1_J400302"
        strSQL &= ",tb1.J400303 as tb1_J400303"
        strSQL &= ",tb1.J400304 as tb1_J400304"
        strSQL &= ",tb1.J400305 as tb1_J400305"
        strSQL &= ",tb1.J400306 as tb1_J400306"
        strSQL &= ",tb1.J400307 as tb1_J400307"
        strSQL &= ",tb1.J400401 as tb1_J400401"
        strSQL &= ",tb1.J400402 as tb1_J400402"
        strSQL &= ",tb1.J400403 as tb1_J400403"
        strSQL &= ",tb1.J400404 as tb1_J400404"
        strSQL &= ",tb1.J400405 as tb1_J400405"
        strSQL &= ",tb1.J400406 as tb1_J400406"
        strSQL &= ",tb1.J400407 as tb1_J400407"
        strSQL &= ",tb1.J404001 as tb1_J404001"
        strSQL &= ",tb1.J404002 as tb1_J404002"
        strSQL &= ",tb1.J404003 as tb1_J404003"
        strSQL &= ",tb1.J404004 as tb1_J404004"
        strSQL &= ",tb1.J404005 as tb1_J404005"
        strSQL &= ",tb1.J404006 as tb1_J404006"
        strSQL &= ",tb1.J404007 as tb1_J404007"
        strSQL &= ",tb1.J404101 as tb1_J404101"
        strSQL &= ",tb1.J404102 as tb1_J404102"
        strSQL &= ",tb1.J404103 as tb1_J404103"
        strSQL &= ",tb1.J404104 as tb1_J404104"
        strSQL &= ",tb1.J404105 as tb1_J404105"
        strSQL &= ",tb1.J404106 as tb1_J404106"
        strSQL &= ",tb1.J404107 as tb1_J404107"
        strSQL &= ",tb1.J404401 as tb1_J404401"
        strSQL &= ",tb1.J404402 as tb1_J404402"
        strSQL &= ",tb1.J404403 as tb1_J404403"
        strSQL &= ",tb1.J404404 as tb1_J404404"
        strSQL &= ",tb1.J404405 as tb1_J404405"
        strSQL &= ",tb1.J404406 as tb1_J404406"
        strSQL &= ",tb1.J404407 as tb1_J404407"
        strSQL &= ",tb1.J404501 as tb1_J404501"
        strSQL &= ",tb1.J404502 as tb1_J404502"
        strSQL &= ",tb1.J404503 as tb1_J404503"
        strSQL &= ",tb1.J404504 as tb1_J404504"
        strSQL &= ",tb1.J404505 as tb1_J404505"
        strSQL &= ",tb1.J404506 as tb1_J404506"
        strSQL &= ",tb1.J404507 as tb1_J404507"
        strSQL &= " from JISY07012 as tb1"
        strSQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        strSQL &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' Same insurer scope rule as J06011更41: gikbn1 = 0 picks one insurer, 1 picks every SEL =
        ' 1 insurer, and other values select nothing.
        strSQL &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Only DIV 00 rows are reset. Rows with other DIV values in JISY07012 are not touched.
        strSQL &= "  and  tb1.DIV = 00 "
        Try
            dc = _database.ExecuteSql2(strSQL)

            If dc.HasRows Then
                While dc.Read

                    strSQL = "UPDATE JISY07012 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row's identifying fields stay as they were.
                    strSQL += " NENDO =  " & "'" & EscapeSqlText(dc("tb1_NENDO")) & "'"
                    strSQL += ",TCD =  " & dc("tb1_TCD")
                    strSQL += ",HCD =  " & dc("tb1_HCD")
                    strSQL += ",DIV =  " & dc("tb1_DIV")
                    strSQL += ",CHKKEY =  " & "'" & EscapeSqlText(dc("tb1_CHKKEY")) & "'"
                    ' The J4001xx–J4004xx and J4040xx columns (suffixes 01–07 each) are set to
                    ' empty strings.
                    strSQL &= ",J400101 =  " & "''"
                    strSQL &= ",J400102 =  " & "''"
                    strSQL &= ",J400103 =  " & "''"
                    strSQL &= ",J400104 =  " & "''"
                    strSQL &= ",J400105 =  " & "''"
                    strSQL &= ",J400106 =  " & "''"
                    strSQL &= ",J400107 =  " & "''"
                    strSQL &= ",J400201 =  " & "''"
                    strSQL &= ",J400202 =  " & "''"
                    strSQL &= ",J400203 =  " & "''"
                    strSQL &= ",J400204 =  " & "''"
                    strSQL &= ",J400205 =  " & "''"
                    strSQL &= ",J400206 =  " & "''"
                    strSQL &= ",J400207 =  " & "''"
                    strSQL &= ",J400301 =  " & "''"
                    strSQL &= ",J400302 =  " & "''"
                    strSQL &= ",J400303 =  " & "''"
                    strSQL &= ",J400304 =  " & "''"
                    strSQL &= ",J400305 =  " & "''"
                    strSQL &= ",J400306 =  " & "''"
                    strSQL &= ",J400307 =  " & "''"
                    strSQL &= ",J400401 =  " & "''"
                    strSQL &= ",J400402 =  " & "''"
                    strSQL &= ",J400403 =  " & "''"
                    strSQL &= ",J400404 =  " & "''"
                    strSQL &= ",J400405 =  " & "''"
                    strSQL &= ",J400406 =  " & "''"
                    strSQL &= ",J400407 =  " & "''"
                    strSQL &= ",J404001 =  " & "''"
                    strSQL &= ",J404002 =  " & "''"
                    strSQL &= ",J404003 =  " & "''"
                    strSQL &= ",J404004 =  " & "''"
                    strSQL &= ",J404005 =  " & "''"
                    strSQL &= ",J404006 =  " & "''"
                    strSQL &= ",J404007 =  " & "''"
                    ' The J4041xx, J4044xx and J4045xx columns (suffixes 01–07 each) are set to 0,
                    ' not to empty strings.
                    strSQL &= ",J404101 =  " & 0
                    strSQL &= ",J404102 =  " & 0
                    strSQL &= ",J404103 =  " & 0
                    strSQL &= ",J404104 =  " & 0
                    strSQL &= ",J404105 =  " & 0
                    strSQL &= ",J404106 =  " & 0
                    strSQL &= ",J404107 =  " & 0
                    strSQL &= ",J404401 =  " & 0
                    strSQL &= ",J404402 =  " & 0
                    strSQL &= ",J404403 =  " & 0
                    strSQL &= ",J404404 =  " & 0
                    strSQL &= ",J404405 =  " & 0
                    strSQL &= ",J404406 =  " & 0
                    strSQL &= ",J404407 =  " & 0
                    strSQL &= ",J404501 =  " & 0
                    strSQL &= ",J404502 =  " & 0
                    strSQL &= ",J404503 =  " & 0
                    strSQL &= ",J404504 =  " & 0
                    strSQL &= ",J404505 =  " & 0
                    strSQL &= ",J404506 =  " & 0
                    strSQL &= ",J404507 =  " & 0
                    ' PKSEQ from the same reader row targets the update, so each selected row is
                    ' updated exactly once.
                    strSQL += " where PKSEQ = " & dc("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)

                End While
            End If

            ' As in J06011更41, reaching here means every update succeeded. Any failure is rethrown
            ' with the method name in front of the message.
            rtn = True

        Catch ex As Exception
            Throw New Exception("J06011更42 " & ex.Message, ex)

        Finally
            If dc IsNot Nothing Then dc.Dispose()
        End Try

        J06011更42 = rtn

    End Function

End Class
