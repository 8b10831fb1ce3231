' Recomputes one set of J columns on the JISY0813 rows that match the current FiscalYear,
' PrefectureNumber and InsurerNumber. A single reader query fetches the matching rows. For each
' row read, an UPDATE is built and executed before the next row is read. Its values come from
' Refer2 lookups against 算出表C and 附表分解F, filtered by that row's own NENDO, TCD and HCD with DIV =
' 03, and eight of its columns are set to 0. The method returns True once the loop finishes, and
' any failure is rethrown with the method's name prefixed.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LoginTest.Classes


Imports BRINOVAN.Module1
Imports BRINOVAN.cfUtility

Partial Public Class ClsKousin更新

    '実更73転
    Function 実更73転() As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader; if that call throws, there is nothing to dispose.
        Dim dr As OdbcDataReader = Nothing

        実更73転 = False

        Dim Sql As String

        ' Every selected column is aliased with a tb1_ prefix, and the loop reads values only
        ' through those aliases (tb1_PKSEQ, tb1_NENDO, tb1_TCD, tb1_HCD), so renaming an alias
        ' here needs the matching change in the dr(...) lookups.
        Sql = "select "
        Sql &= " tb1.PKSEQ as tb1_PKSEQ"
        Sql &= ",tb1.NENDO as tb1_NENDO"
        Sql &= ",tb1.TCD as tb1_TCD"
        Sql &= ",tb1.HCD as tb1_HCD"
        Sql &= ",tb1.J0001 as tb1_J0001"
        Sql &= ",tb1.J0011 as tb1_J0011"
        Sql &= ",tb1.J0012 as tb1_J0012"
        Sql &= ",tb1.J0013 as tb1_J0013"
        Sql &= ",tb1.J0015 as tb1_J0015"
        Sql &= ",tb1.J0016 as tb1_J0016"
        Sql &= ",tb1.J0017 as tb1_J0017"
        Sql &= ",tb1.J0018 as tb1_J0018"
        Sql &= ",tb1.J0019 as tb1_J0019"
        Sql &= ",tb1.J0021 as tb1_J0021"
        Sql &= ",tb1.J0022 as tb1_J0022"
        Sql &= ",tb1.J0023 as tb1_J0023"
        Sql &= ",tb1.J0025 as tb1_J0025"
        Sql &= ",tb1.J0026 as tb1_J0026"
        Sql &= ",tb1.J0027 as tb1_J0027"
        Sql &= ",tb1.J0028 as tb1_J0028"
        Sql &= ",tb1.J0029 as tb1_J0029"
        Sql &= ",tb1.J0031 as tb1_J0031"
        Sql &= ",tb1.J0032 as tb1_J0032"
        Sql &= ",tb1.J0033 as tb1_J0033"
        Sql &= ",tb1.J0035 as tb1_J0035"
        Sql &= ",tb1.J0036 as tb1_J0036"
        Sql &= ",tb1.J0037 as tb1_J0037"
        Sql &= ",tb1.J0038 as tb1_J0038"
        Sql &= ",tb1.J0039 as tb1_J0039"
        Sql &= ",tb1.J0041 as tb1_J0041"
        Sql &= ",tb1.J0042 as tb1_J0042"
        Sql &= ",tb1.J0043 as tb1_J0043"
        Sql &= ",tb1.J0045 as tb1_J0045"
        Sql &= ",tb1.J0046 as tb1_J0046"
        Sql &= ",tb1.J0047 as tb1_J0047"
        Sql &= ",tb1.J0048 as tb1_J0048"
        Sql &= ",tb1.J0049 as tb1_J0049"
        Sql &= ",tb1.J0051 as tb1_J0051"
        Sql &= ",tb1.J0052 as tb1_J0052"
        Sql &= ",tb1.J0053 as tb1_J0053"
        Sql &= ",tb1.J0055 as tb1_J0055"
        Sql &= ",tb1.J0056 as tb1_J0056"
        Sql &= ",tb1.J0057 as tb1_J0057"
        Sql &= ",tb1.J0058 as tb1_J0058"
        Sql &= ",tb1.J0059 as tb1_J0059"
        Sql &= ",tb1.J0061 as tb1_J0061"
        Sql &= ",tb1.J0062 as tb1_J0062"
        Sql &= ",tb1.J0071 as tb1_J0071"
        Sql &= ",tb1.J0072 as tb1_J0072"
        Sql &= ",tb1.J0073 as tb1_J0073"
        Sql &= ",tb1.J0075 as tb1_J0075"
        Sql &= ",tb1.J0076 as tb1_J0076"
        Sql &= ",tb1.J0078 as tb1_J0078"
        Sql &= ",tb1.J0079 as tb1_J0079"
        Sql &= ",tb1.J0081 as tb1_J0081"
        Sql &= ",tb1.J0082 as tb1_J0082"
        Sql &= ",tb1.J0083 as tb1_J0083"
        Sql &= ",tb1.J0085 as tb1_J0085"
        Sql &= ",tb1.J0086 as tb1_J0086"
        Sql &= ",tb1.J0088 as tb1_J0088"
        Sql &= ",tb1.J0089 as tb1_J0089"
        Sql &= ",tb1.J0091 as tb1_J0091"
        Sql &= ",tb1.J0092 as tb1_J0092"
        Sql &= ",tb1.J0093 as tb1_J0093"
        Sql &= ",tb1.J0095 as tb1_J0095"
        Sql &= ",tb1.J0096 as tb1_J0096"
        Sql &= ",tb1.J0098 as tb1_J0098"
        Sql &= ",tb1.J0099 as tb1_J0099"
        Sql &= ",tb1.J0101 as tb1_J0101"
        Sql &= ",tb1.J0102 as tb1_J0102"
        Sql &= ",tb1.J0103 as tb1_J0103"
        Sql &= ",tb1.J0105 as tb1_J0105"
        Sql &= ",tb1.J0106 as tb1_J0106"
        Sql &= ",tb1.J0108 as tb1_J0108"
        Sql &= ",tb1.J0109 as tb1_J0109"
        Sql &= ",tb1.J0111 as tb1_J0111"
        Sql &= ",tb1.J0112 as tb1_J0112"
        Sql &= ",tb1.J0113 as tb1_J0113"
        Sql &= ",tb1.J0115 as tb1_J0115"
        Sql &= ",tb1.J0116 as tb1_J0116"
        Sql &= ",tb1.J0118 as tb1_J0118"
        Sql &= ",tb1.J0119 as tb1_J0119"
        Sql &= ",tb1.J0121 as tb1_J0121"
        Sql &= ",tb1.J0122 as tb1_J0122"
        Sql &= ",tb1.J0131 as tb1_J0131"
        Sql &= ",tb1.J0132 as tb1_J0132"
        Sql &= ",tb1.J0133 as tb1_J0133"
        Sql &= ",tb1.J0135 as tb1_J0135"
        Sql &= ",tb1.J0136 as tb1_J0136"
        Sql &= ",tb1.J0137 as tb1_J0137"
        Sql &= ",tb1.J0138 as tb1_J0138"
        Sql &= ",tb1.J0139 as tb1_J0139"
        Sql &= ",tb1.J0141 as tb1_J0141"
        Sql &= ",tb1.J0142 as tb1_J0142"
        Sql &= ",tb1.J0143 as tb1_J0143"
        Sql &= ",tb1.J0145 as tb1_J0145"
        Sql &= ",tb1.J0146 as tb1_J0146"
        Sql &= ",tb1.J0147 as tb1_J0147"
        Sql &= ",tb1.J0148 as tb1_J0148"
        Sql &= ",tb1.J0149 as tb1_J0149"
        Sql &= ",tb1.J0151 as tb1_J0151"
        Sql &= ",tb1.J0152 as tb1_J0152"
        Sql &= ",tb1.J0161 as tb1_J0161"
        Sql &= ",tb1.J0162 as tb1_J0162"
        Sql &= ",tb1.J0163 as tb1_J0163"
        Sql &= ",tb1.J0165 as tb1_J0165"
        Sql &= ",tb1.J0166 as tb1_J0166"
        Sql &= ",tb1.J0167 as tb1_J0167"
        Sql &= ",tb1.J0168 as tb1_J0168"
        Sql &= ",tb1.J0171 as tb1_J0171"
        Sql &= ",tb1.J0172 as tb1_J0172"
        Sql &= ",tb1.J0173 as tb1_J0173"
        Sql &= ",tb1.J0175 as tb1_J0175"
        Sql &= ",tb1.J0176 as tb1_J0176"
        Sql &= ",tb1.J0177 as tb1_J0177"
        Sql &= ",tb1.J0178 as tb1_J0178"
        Sql &= ",tb1.J0179 as tb1_J0179"
        Sql &= ",tb1.J0181 as tb1_J0181"
        Sql &= ",tb1.J0182 as tb1_J0182"
        Sql &= ",tb1.J0191 as tb1_J0191"
        Sql &= ",tb1.J0192 as tb1_J0192"
        Sql &= ",tb1.J0193 as tb1_J0193"
        Sql &= " from JISY0813 as tb1"
        ' The filter uses members of the enclosing class: the year is embedded as a quoted string,
        ' while the prefecture and insurer numbers are embedded unquoted through ToString. With
        ' PrefectureNumber 5 and InsurerNumber 12, for example, the clause ends "and tb1.TCD = 5
        ' and tb1.HCD = 12".
        Sql &= " where tb1.NENDO =  '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString
        Sql &= ";"

        Try
            ' All matching rows come through this one reader, and the updates below are issued one
            ' per row while it is still open.
            dr = _database.ExecuteSql2(Sql, -1)

            ' With no matching rows the loop is skipped, nothing is updated, and the method still
            ' reports True.
            If dr.HasRows Then
                While dr.Read
                    Dim SqlU As String

                    ' The UPDATE text is rebuilt from scratch for each row, so no SET clause
                    ' carries over from one row to the next.
                    SqlU = "UPDATE JISY0813 SET "
                    ' Refer2 receives a table name, a column or aggregate expression and a
                    ' where-clause fragment, and its result is pasted directly after the equals
                    ' sign. The criteria reuse the current row's NENDO (quoted), TCD and HCD with
                    ' DIV = 03. A row with TCD 5 and HCD 12 therefore looks up 算出表C where NENDO =
                    ' '<its year>' And TCD = 5 And HCD = 12 And DIV = 03.
                    SqlU &= " J0011 =  " & Refer2("算出表C", "T11", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0012 =  " & Refer2("算出表C", "T12", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    ' In each block of J columns, the slot ending in 5 (J0015, J0035, J0055,
                    ' J0075, J0095, J0115, J0145, J0175) is written as a literal 0 instead of
                    ' being looked up.
                    SqlU &= ",J0015 =  " & 0
                    SqlU &= ",J0016 =  " & Refer2("算出表C", "T14", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0017 =  " & Refer2("算出表C", "T15", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    ' The 附表分解F values are totals: sum(F000n) over the rows for this key where
                    ' 療食区分 = 1, 該当１号２号区分 = 2 and 給付割合 is nonzero. F0001, F0002, F0005 and F0006
                    ' map onto J0031, J0032, J0036 and J0037.
                    SqlU &= ",J0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    SqlU &= ",J0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    SqlU &= ",J0035 =  " & 0
                    SqlU &= ",J0036 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    SqlU &= ",J0037 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    ' These are the same four sums as the J003x block, differing only in 該当１号２号区分
                    ' = 4, and they are written to J0051 through J0057.
                    SqlU &= ",J0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    SqlU &= ",J0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    SqlU &= ",J0055 =  " & 0
                    SqlU &= ",J0056 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    SqlU &= ",J0057 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03" & " And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' This 算出表C block reads only T211, T212 and T214, into J0071, J0072 and J0076,
                    ' with J0075 zeroed.
                    SqlU &= ",J0071 =  " & Refer2("算出表C", "T211", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0072 =  " & Refer2("算出表C", "T212", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0075 =  " & 0
                    SqlU &= ",J0076 =  " & Refer2("算出表C", "T214", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    ' With 療食区分 = 2 only F0001, F0002 and F0005 are summed. J0091, J0092 and J0096
                    ' get these sums here, and J0111, J0112 and J0116 get them below; no F0006
                    ' total is written for this 療食区分.
                    SqlU &= ",J0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    SqlU &= ",J0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    SqlU &= ",J0095 =  " & 0
                    SqlU &= ",J0096 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    SqlU &= ",J0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    SqlU &= ",J0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    SqlU &= ",J0115 =  " & 0
                    SqlU &= ",J0116 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' T411, T412, T414 and T415 land in J0141, J0142, J0146 and J0147. Selected
                    ' columns that are absent from this SET list, such as J0143, keep their stored
                    ' values.
                    SqlU &= ",J0141 =  " & Refer2("算出表C", "T411", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0142 =  " & Refer2("算出表C", "T412", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0145 =  " & 0
                    SqlU &= ",J0146 =  " & Refer2("算出表C", "T414", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0147 =  " & Refer2("算出表C", "T415", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0171 =  " & Refer2("算出表C", "T511", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0172 =  " & Refer2("算出表C", "T512", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0175 =  " & 0
                    SqlU &= ",J0176 =  " & Refer2("算出表C", "T514", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    SqlU &= ",J0177 =  " & Refer2("算出表C", "T515", "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = 03", "")
                    ' The PKSEQ from the current reader row limits the update to the row just
                    ' read, so each row is rewritten from lookups keyed on its own NENDO, TCD and
                    ' HCD.
                    SqlU += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The update runs before dr.Read advances, so its values are written before
                    ' the next row's lookups start. A failure here leaves the loop through the
                    ' Catch below.
                    _database.ExecuteSql(SqlU, -1)

                End While
            End If
            実更73転 = True

        Catch ex As Exception
            ' Any failure, including one from Refer2 or an UPDATE, is wrapped with the method name
            ' in front of the message and the original kept as InnerException. The method
            ' therefore never returns False: it either returns True or throws.
            Throw New Exception("実更73転 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure and releases the reader opened by ExecuteSql2; the
            ' Nothing check covers a failure that happens before the reader was assigned.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function


End Class
