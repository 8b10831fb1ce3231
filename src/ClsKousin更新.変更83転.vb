' Recomputes a set of H-columns in table HENY0913 for the rows of one fiscal year, prefecture
' number and insurer number. It refills them from figures in 算出表A and from sums over 附表分解F. The
' function opens a reader over the matching HENY0913 rows, then builds and runs one UPDATE per
' row, keyed by that row's PKSEQ. Every looked-up value is limited to DIV = 03 and to the row's
' own NENDO, TCD and HCD. FiscalYear, PrefectureNumber, InsurerNumber, _database and Refer2 come
' from elsewhere in the partial class and must be ready before the call.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Returns True once every matching row has been updated, and also when no row matches. Any
    ''' failure is rethrown as an exception, so False is never returned to the caller.
    ''' </summary>
    Public Function 変更83転() As Boolean
        ' Declared outside Try and set to Nothing so the Finally block can test it and dispose it
        ' even when the query itself fails before a reader exists.
        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim retBool As Boolean = False
        ' The select list carries PKSEQ, the three key columns and many H-columns, each aliased
        ' with a tb1_ prefix. The loop below reads values by these aliases, so renaming an alias
        ' means changing every matching reader("...") lookup as well.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.H0001 as tb1_H0001"
        strSQL += ",tb1.H0011 as tb1_H0011"
        strSQL += ",tb1.H0012 as tb1_H0012"
        strSQL += ",tb1.H0013 as tb1_H0013"
        strSQL += ",tb1.H0014 as tb1_H0014"
        strSQL += ",tb1.H0015 as tb1_H0015"
        strSQL += ",tb1.H0016 as tb1_H0016"
        strSQL += ",tb1.H0017 as tb1_H0017"
        strSQL += ",tb1.H0018 as tb1_H0018"
        strSQL += ",tb1.H0021 as tb1_H0021"
        strSQL += ",tb1.H0022 as tb1_H0022"
        strSQL += ",tb1.H0023 as tb1_H0023"
        strSQL += ",tb1.H0024 as tb1_H0024"
        strSQL += ",tb1.H0025 as tb1_H0025"
        strSQL += ",tb1.H0026 as tb1_H0026"
        strSQL += ",tb1.H0027 as tb1_H0027"
        strSQL += ",tb1.H0028 as tb1_H0028"
        strSQL += ",tb1.H0031 as tb1_H0031"
        strSQL += ",tb1.H0032 as tb1_H0032"
        strSQL += ",tb1.H0033 as tb1_H0033"
        strSQL += ",tb1.H0034 as tb1_H0034"
        strSQL += ",tb1.H0035 as tb1_H0035"
        strSQL += ",tb1.H0036 as tb1_H0036"
        strSQL += ",tb1.H0037 as tb1_H0037"
        strSQL += ",tb1.H0038 as tb1_H0038"
        strSQL += ",tb1.H0041 as tb1_H0041"
        strSQL += ",tb1.H0042 as tb1_H0042"
        strSQL += ",tb1.H0043 as tb1_H0043"
        strSQL += ",tb1.H0044 as tb1_H0044"
        strSQL += ",tb1.H0045 as tb1_H0045"
        strSQL += ",tb1.H0046 as tb1_H0046"
        strSQL += ",tb1.H0047 as tb1_H0047"
        strSQL += ",tb1.H0048 as tb1_H0048"
        strSQL += ",tb1.H0051 as tb1_H0051"
        strSQL += ",tb1.H0052 as tb1_H0052"
        strSQL += ",tb1.H0053 as tb1_H0053"
        strSQL += ",tb1.H0054 as tb1_H0054"
        strSQL += ",tb1.H0055 as tb1_H0055"
        strSQL += ",tb1.H0056 as tb1_H0056"
        strSQL += ",tb1.H0057 as tb1_H0057"
        strSQL += ",tb1.H0058 as tb1_H0058"
        strSQL += ",tb1.H0061 as tb1_H0061"
        strSQL += ",tb1.H0062 as tb1_H0062"
        strSQL += ",tb1.H0071 as tb1_H0071"
        strSQL += ",tb1.H0072 as tb1_H0072"
        strSQL += ",tb1.H0073 as tb1_H0073"
        strSQL += ",tb1.H0074 as tb1_H0074"
        strSQL += ",tb1.H0075 as tb1_H0075"
        strSQL += ",tb1.H0077 as tb1_H0077"
        strSQL += ",tb1.H0078 as tb1_H0078"
        strSQL += ",tb1.H0081 as tb1_H0081"
        strSQL += ",tb1.H0082 as tb1_H0082"
        strSQL += ",tb1.H0083 as tb1_H0083"
        strSQL += ",tb1.H0084 as tb1_H0084"
        strSQL += ",tb1.H0085 as tb1_H0085"
        strSQL += ",tb1.H0087 as tb1_H0087"
        strSQL += ",tb1.H0088 as tb1_H0088"
        strSQL += ",tb1.H0091 as tb1_H0091"
        strSQL += ",tb1.H0092 as tb1_H0092"
        strSQL += ",tb1.H0093 as tb1_H0093"
        strSQL += ",tb1.H0094 as tb1_H0094"
        strSQL += ",tb1.H0095 as tb1_H0095"
        strSQL += ",tb1.H0097 as tb1_H0097"
        strSQL += ",tb1.H0098 as tb1_H0098"
        strSQL += ",tb1.H0101 as tb1_H0101"
        strSQL += ",tb1.H0102 as tb1_H0102"
        strSQL += ",tb1.H0103 as tb1_H0103"
        strSQL += ",tb1.H0104 as tb1_H0104"
        strSQL += ",tb1.H0105 as tb1_H0105"
        strSQL += ",tb1.H0107 as tb1_H0107"
        strSQL += ",tb1.H0108 as tb1_H0108"
        strSQL += ",tb1.H0111 as tb1_H0111"
        strSQL += ",tb1.H0112 as tb1_H0112"
        strSQL += ",tb1.H0113 as tb1_H0113"
        strSQL += ",tb1.H0114 as tb1_H0114"
        strSQL += ",tb1.H0115 as tb1_H0115"
        strSQL += ",tb1.H0117 as tb1_H0117"
        strSQL += ",tb1.H0118 as tb1_H0118"
        strSQL += ",tb1.H0121 as tb1_H0121"
        strSQL += ",tb1.H0122 as tb1_H0122"
        strSQL += ",tb1.H0131 as tb1_H0131"
        strSQL += ",tb1.H0132 as tb1_H0132"
        strSQL += ",tb1.H0133 as tb1_H0133"
        strSQL += ",tb1.H0134 as tb1_H0134"
        strSQL += ",tb1.H0135 as tb1_H0135"
        strSQL += ",tb1.H0136 as tb1_H0136"
        strSQL += ",tb1.H0137 as tb1_H0137"
        strSQL += ",tb1.H0138 as tb1_H0138"
        strSQL += ",tb1.H0141 as tb1_H0141"
        strSQL += ",tb1.H0142 as tb1_H0142"
        strSQL += ",tb1.H0143 as tb1_H0143"
        strSQL += ",tb1.H0144 as tb1_H0144"
        strSQL += ",tb1.H0145 as tb1_H0145"
        strSQL += ",tb1.H0146 as tb1_H0146"
        strSQL += ",tb1.H0147 as tb1_H0147"
        strSQL += ",tb1.H0148 as tb1_H0148"
        strSQL += ",tb1.H0151 as tb1_H0151"
        strSQL += ",tb1.H0152 as tb1_H0152"
        strSQL += ",tb1.H0161 as tb1_H0161"
        strSQL += ",tb1.H0162 as tb1_H0162"
        strSQL += ",tb1.H0163 as tb1_H0163"
        strSQL += ",tb1.H0164 as tb1_H0164"
        strSQL += ",tb1.H0165 as tb1_H0165"
        strSQL += ",tb1.H0166 as tb1_H0166"
        strSQL += ",tb1.H0167 as tb1_H0167"
        strSQL += ",tb1.H0168 as tb1_H0168"
        strSQL += ",tb1.H0171 as tb1_H0171"
        strSQL += ",tb1.H0172 as tb1_H0172"
        strSQL += ",tb1.H0173 as tb1_H0173"
        strSQL += ",tb1.H0174 as tb1_H0174"
        strSQL += ",tb1.H0175 as tb1_H0175"
        strSQL += ",tb1.H0176 as tb1_H0176"
        strSQL += ",tb1.H0177 as tb1_H0177"
        strSQL += ",tb1.H0178 as tb1_H0178"
        strSQL += ",tb1.H0181 as tb1_H0181"
        strSQL += ",tb1.H0182 as tb1_H0182"
        strSQL += ",tb1.H0191 as tb1_H0191"
        strSQL += ",tb1.H0192 as tb1_H0192"
        strSQL += ",tb1.H0193 as tb1_H0193"
        strSQL += " from HENY0913 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are spliced in unquoted as
        ' numbers. PrefectureNumber and InsurerNumber must therefore render as plain digits
        ' through ToString, or the statement will not parse.
        strSQL += " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"
        Try
            ' The -1 argument is passed through unchanged, and the same value is used for the
            ' UPDATE calls further down.
            reader = _database.ExecuteSql2(strSQL, -1)
            ' With no matching rows the loop is skipped entirely, nothing is written, and the
            ' function still reaches the success path.
            If reader.HasRows Then
                Do While reader.Read()
                    ' Each source row gets its own UPDATE, run in read order. This method opens no
                    ' transaction around the loop, so each statement is issued on its own.
                    Dim strSQL2 As String = "UPDATE HENY0913 SET "
                    ' Each Refer2 result is concatenated straight into the SQL text after "=", so
                    ' it must come back as text the database accepts as a value. The condition
                    ' passed in repeats the current row's NENDO (quoted), TCD and HCD, plus DIV =
                    ' 03.
                    strSQL2 &= " H0011 =  " & Refer2("算出表A", "T11", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0012 =  " & Refer2("算出表A", "T12", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    ' Column numbers shift in the 算出表A groups. H0014 is forced to 0, while H0015
                    ' and H0016 take T14 and T15. For example, T14 of the matching 算出表A row lands
                    ' in H0015, not H0014. Every group below likewise zeroes its fourth slot:
                    ' H0034, H0054, H0074, H0094, H0114, H0144 and H0174.
                    strSQL2 &= ",H0014 =  " & 0
                    strSQL2 &= ",H0015 =  " & Refer2("算出表A", "T14", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0016 =  " & Refer2("算出表A", "T15", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    ' 附表分解F values are summed over all qualifying rows, not read singly, and rows
                    ' with 給付割合 = 0 are left out. F digits line up with H digits with no shift:
                    ' F0001→H0031, F0002→H0032, F0005→H0035, F0006→H0036. The 療食区分 = 1 and
                    ' 該当１号２号区分 = 2 pair selects this H003x block.
                    strSQL2 &= ",H0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL2 &= ",H0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL2 &= ",H0034 =  " & 0
                    strSQL2 &= ",H0035 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL2 &= ",H0036 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    ' Same four sums as the H003x block, but with 該当１号２号区分 = 4, so they feed
                    ' H0051, H0052, H0055 and H0056.
                    strSQL2 &= ",H0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL2 &= ",H0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL2 &= ",H0054 =  " & 0
                    strSQL2 &= ",H0055 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL2 &= ",H0056 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' 算出表A T2xx figures fill the H007x block with the same shift as the first
                    ' group: T211→H0071, T212→H0072, T214→H0075. No fifth value is written for
                    ' this block.
                    strSQL2 &= ",H0071 =  " & Refer2("算出表A", "T211", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0072 =  " & Refer2("算出表A", "T212", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0074 =  " & 0
                    strSQL2 &= ",H0075 =  " & Refer2("算出表A", "T214", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    ' The 療食区分 = 2 blocks write only the F0001, F0002 and F0005 sums. H0096 and
                    ' H0116 are not in the SET list, so they keep whatever is stored. 該当１号２号区分 = 2
                    ' feeds H0091–H0095 here.
                    strSQL2 &= ",H0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL2 &= ",H0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL2 &= ",H0094 =  " & 0
                    strSQL2 &= ",H0095 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    ' With 該当１号２号区分 = 4, the same three sums go to H0111, H0112 and H0115.
                    strSQL2 &= ",H0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL2 &= ",H0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL2 &= ",H0114 =  " & 0
                    strSQL2 &= ",H0115 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' T41x figures go to H014x with the shifted mapping: T411→H0141, T412→H0142,
                    ' T414→H0145, T415→H0146.
                    strSQL2 &= ",H0141 =  " & Refer2("算出表A", "T411", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0142 =  " & Refer2("算出表A", "T412", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0144 =  " & 0
                    strSQL2 &= ",H0145 =  " & Refer2("算出表A", "T414", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0146 =  " & Refer2("算出表A", "T415", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    ' T51x figures follow the same pattern into H017x, so T514 lands in H0175 and
                    ' T515 in H0176.
                    strSQL2 &= ",H0171 =  " & Refer2("算出表A", "T511", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0172 =  " & Refer2("算出表A", "T512", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0174 =  " & 0
                    strSQL2 &= ",H0175 =  " & Refer2("算出表A", "T514", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    strSQL2 &= ",H0176 =  " & Refer2("算出表A", "T515", "NENDO = '" & reader("tb1_NENDO") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 03", "")
                    ' The WHERE clause uses the PKSEQ of the row being read, so each statement
                    ' touches only that one row. Every SET value depends only on that row's NENDO,
                    ' TCD and HCD.
                    strSQL2 += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' The UPDATE runs while the reader is still on the current row. Read advances
                    ' only after this statement returns, and a throw here ends the loop, leaving
                    ' later rows untouched.
                    _database.ExecuteSql(strSQL2, -1)
                Loop
            End If
            ' Reached only after every row's UPDATE has run without throwing.
            retBool = True
            Return retBool
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException. Callers can then tell which update routine failed and still see the
            ' underlying database error.
            Throw New Exception("変更83転 " & ex.Message, ex)
        Finally
            ' Runs on both the Return path and the Throw path, so the reader is released however
            ' the Try block ends.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function

End Class
