' Recomputes a set of J-columns in JISY081 for the rows that match the class's FiscalYear,
' PrefectureNumber and InsurerNumber. One select pulls the matching rows. For each row, the method
' builds a single UPDATE whose values come from Refer2 lookups against 算出表C and 附表分解F, keyed by
' that row's NENDO, TCD and HCD with DIV = 01, and it also forces several columns to 0. Each
' update targets its row by PKSEQ and runs through _database.ExecuteSql while the reader is still
' positioned on that row. The reader is disposed in Finally, and any failure is rethrown with the
' method name prefixed.
Imports System.Linq.Enumerable
Imports System.Xml.XPath
Imports Microsoft.VisualBasic


Partial Public Class ClsKousin更新

    ''' <summary>
    ''' 指定の年度のデータを更新する
    ''' </summary>
    Public Function 実更71転() As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes one.
        Dim RS1 As System.Data.Odbc.OdbcDataReader = Nothing

        実更71転 = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values through these
        ' aliases (tb1_PKSEQ, tb1_NENDO, tb1_TCD, tb1_HCD), so renaming an alias here means
        ' changing the matching RS1(...) lookups below.
        Dim SQL_SELECT As String = "select "

        ' PKSEQ is the value later placed in the UPDATE's where clause to aim each statement at
        ' the row being read.
        SQL_SELECT += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO, TCD and HCD of each row are copied into every Refer2 condition, so each lookup is
        ' scoped to the same year and codes as that row.
        SQL_SELECT += ",tb1.NENDO as tb1_NENDO"
        SQL_SELECT += ",tb1.TCD as tb1_TCD"
        SQL_SELECT += ",tb1.HCD as tb1_HCD"
        SQL_SELECT += ",tb1.J0001 as tb1_J0001"
        SQL_SELECT += ",tb1.J0011 as tb1_J0011"
        SQL_SELECT += ",tb1.J0012 as tb1_J0012"
        SQL_SELECT += ",tb1.J0013 as tb1_J0013"
        SQL_SELECT += ",tb1.J0014 as tb1_J0014"
        SQL_SELECT += ",tb1.J0015 as tb1_J0015"
        SQL_SELECT += ",tb1.J0016 as tb1_J0016"
        SQL_SELECT += ",tb1.J0017 as tb1_J0017"
        SQL_SELECT += ",tb1.J0018 as tb1_J0018"
        SQL_SELECT += ",tb1.J0019 as tb1_J0019"
        SQL_SELECT += ",tb1.J0021 as tb1_J0021"
        SQL_SELECT += ",tb1.J0022 as tb1_J0022"
        SQL_SELECT += ",tb1.J0023 as tb1_J0023"
        SQL_SELECT += ",tb1.J0024 as tb1_J0024"
        SQL_SELECT += ",tb1.J0025 as tb1_J0025"
        SQL_SELECT += ",tb1.J0026 as tb1_J0026"
        SQL_SELECT += ",tb1.J0027 as tb1_J0027"
        SQL_SELECT += ",tb1.J0028 as tb1_J0028"
        SQL_SELECT += ",tb1.J0029 as tb1_J0029"
        SQL_SELECT += ",tb1.J0031 as tb1_J0031"
        SQL_SELECT += ",tb1.J0032 as tb1_J0032"
        SQL_SELECT += ",tb1.J0033 as tb1_J0033"
        SQL_SELECT += ",tb1.J0034 as tb1_J0034"
        SQL_SELECT += ",tb1.J0035 as tb1_J0035"
        SQL_SELECT += ",tb1.J0036 as tb1_J0036"
        SQL_SELECT += ",tb1.J0037 as tb1_J0037"
        SQL_SELECT += ",tb1.J0038 as tb1_J0038"
        SQL_SELECT += ",tb1.J0039 as tb1_J0039"
        SQL_SELECT += ",tb1.J0041 as tb1_J0041"
        SQL_SELECT += ",tb1.J0042 as tb1_J0042"
        SQL_SELECT += ",tb1.J0043 as tb1_J0043"
        SQL_SELECT += ",tb1.J0044 as tb1_J0044"
        SQL_SELECT += ",tb1.J0045 as tb1_J0045"
        SQL_SELECT += ",tb1.J0046 as tb1_J0046"
        SQL_SELECT += ",tb1.J0047 as tb1_J0047"
        SQL_SELECT += ",tb1.J0048 as tb1_J0048"
        SQL_SELECT += ",tb1.J0049 as tb1_J0049"
        SQL_SELECT += ",tb1.J0051 as tb1_J0051"
        SQL_SELECT += ",tb1.J0052 as tb1_J0052"
        SQL_SELECT += ",tb1.J0053 as tb1_J0053"
        SQL_SELECT += ",tb1.J0054 as tb1_J0054"
        SQL_SELECT += ",tb1.J0055 as tb1_J0055"
        SQL_SELECT += ",tb1.J0056 as tb1_J0056"
        SQL_SELECT += ",tb1.J0057 as tb1_J0057"
        SQL_SELECT += ",tb1.J0058 as tb1_J0058"
        SQL_SELECT += ",tb1.J0059 as tb1_J0059"
        SQL_SELECT += ",tb1.J0061 as tb1_J0061"
        SQL_SELECT += ",tb1.J0062 as tb1_J0062"
        SQL_SELECT += ",tb1.J0071 as tb1_J0071"
        SQL_SELECT += ",tb1.J0072 as tb1_J0072"
        SQL_SELECT += ",tb1.J0073 as tb1_J0073"
        SQL_SELECT += ",tb1.J0075 as tb1_J0075"
        SQL_SELECT += ",tb1.J0076 as tb1_J0076"
        SQL_SELECT += ",tb1.J0078 as tb1_J0078"
        SQL_SELECT += ",tb1.J0079 as tb1_J0079"
        SQL_SELECT += ",tb1.J0081 as tb1_J0081"
        SQL_SELECT += ",tb1.J0082 as tb1_J0082"
        SQL_SELECT += ",tb1.J0083 as tb1_J0083"
        SQL_SELECT += ",tb1.J0085 as tb1_J0085"
        SQL_SELECT += ",tb1.J0086 as tb1_J0086"
        SQL_SELECT += ",tb1.J0088 as tb1_J0088"
        SQL_SELECT += ",tb1.J0089 as tb1_J0089"
        SQL_SELECT += ",tb1.J0091 as tb1_J0091"
        SQL_SELECT += ",tb1.J0092 as tb1_J0092"
        SQL_SELECT += ",tb1.J0093 as tb1_J0093"
        SQL_SELECT += ",tb1.J0095 as tb1_J0095"
        SQL_SELECT += ",tb1.J0096 as tb1_J0096"
        SQL_SELECT += ",tb1.J0098 as tb1_J0098"
        SQL_SELECT += ",tb1.J0099 as tb1_J0099"
        SQL_SELECT += ",tb1.J0101 as tb1_J0101"
        SQL_SELECT += ",tb1.J0102 as tb1_J0102"
        SQL_SELECT += ",tb1.J0103 as tb1_J0103"
        SQL_SELECT += ",tb1.J0105 as tb1_J0105"
        SQL_SELECT += ",tb1.J0106 as tb1_J0106"
        SQL_SELECT += ",tb1.J0108 as tb1_J0108"
        SQL_SELECT += ",tb1.J0111 as tb1_J0111"
        SQL_SELECT += ",tb1.J0112 as tb1_J0112"
        SQL_SELECT += ",tb1.J0113 as tb1_J0113"
        SQL_SELECT += ",tb1.J0115 as tb1_J0115"
        SQL_SELECT += ",tb1.J0116 as tb1_J0116"
        SQL_SELECT += ",tb1.J0118 as tb1_J0118"
        SQL_SELECT += ",tb1.J0119 as tb1_J0119"
        SQL_SELECT += ",tb1.J0121 as tb1_J0121"
        SQL_SELECT += ",tb1.J0122 as tb1_J0122"
        SQL_SELECT += ",tb1.J0131 as tb1_J0131"
        SQL_SELECT += ",tb1.J0132 as tb1_J0132"
        SQL_SELECT += ",tb1.J0133 as tb1_J0133"
        SQL_SELECT += ",tb1.J0134 as tb1_J0134"
        SQL_SELECT += ",tb1.J0135 as tb1_J0135"
        SQL_SELECT += ",tb1.J0136 as tb1_J0136"
        SQL_SELECT += ",tb1.J0137 as tb1_J0137"
        SQL_SELECT += ",tb1.J0138 as tb1_J0138"
        SQL_SELECT += ",tb1.J0139 as tb1_J0139"
        SQL_SELECT += ",tb1.J0141 as tb1_J0141"
        SQL_SELECT += ",tb1.J0142 as tb1_J0142"
        SQL_SELECT += ",tb1.J0143 as tb1_J0143"
        SQL_SELECT += ",tb1.J0144 as tb1_J0144"
        SQL_SELECT += ",tb1.J0145 as tb1_J0145"
        SQL_SELECT += ",tb1.J0146 as tb1_J0146"
        SQL_SELECT += ",tb1.J0147 as tb1_J0147"
        SQL_SELECT += ",tb1.J0148 as tb1_J0148"
        SQL_SELECT += ",tb1.J0149 as tb1_J0149"
        SQL_SELECT += ",tb1.J0151 as tb1_J0151"
        SQL_SELECT += ",tb1.J0152 as tb1_J0152"
        SQL_SELECT += ",tb1.J0161 as tb1_J0161"
        SQL_SELECT += ",tb1.J0162 as tb1_J0162"
        SQL_SELECT += ",tb1.J0163 as tb1_J0163"
        SQL_SELECT += ",tb1.J0165 as tb1_J0165"
        SQL_SELECT += ",tb1.J0166 as tb1_J0166"
        SQL_SELECT += ",tb1.J0167 as tb1_J0167"
        SQL_SELECT += ",tb1.J0168 as tb1_J0168"
        SQL_SELECT += ",tb1.J0171 as tb1_J0171"
        SQL_SELECT += ",tb1.J0172 as tb1_J0172"
        SQL_SELECT += ",tb1.J0173 as tb1_J0173"
        SQL_SELECT += ",tb1.J0175 as tb1_J0175"
        SQL_SELECT += ",tb1.J0176 as tb1_J0176"
        SQL_SELECT += ",tb1.J0177 as tb1_J0177"
        SQL_SELECT += ",tb1.J0178 as tb1_J0178"
        SQL_SELECT += ",tb1.J0179 as tb1_J0179"
        SQL_SELECT += ",tb1.J0181 as tb1_J0181"
        SQL_SELECT += ",tb1.J0182 as tb1_J0182"
        SQL_SELECT += ",tb1.J0191 as tb1_J0191"
        SQL_SELECT += ",tb1.J0192 as tb1_J0192"
        SQL_SELECT += ",tb1.J0193 as tb1_J0193"

        ' Only JISY081 is read; tb1 is just the alias that the select list refers to.
        SQL_SELECT += " from JISY081 as tb1"

        ' The filter is built from FiscalYear, PrefectureNumber and InsurerNumber: the year goes
        ' in quotes as text, and the two numbers go in bare via ToString. With year Y,
        ' PrefectureNumber 13 and InsurerNumber 7 it reads " where tb1.NENDO = 'Y' and tb1.TCD =
        ' 13 and tb1.HCD = 7;".
        SQL_SELECT += " where tb1.NENDO =  '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"
        ' Everything that touches the database sits inside this Try, so the Finally below disposes
        ' the reader on both success and failure.
        Try

            ' Opens the reader over the filtered rows; if this call throws, RS1 stays Nothing.
            RS1 = _database.ExecuteSql2(SQL_SELECT, -1)

            ' With no matching rows the loop is skipped, and the method still returns True, having
            ' changed nothing.
            If RS1.HasRows = True Then
                ' Each Read advances to the next matching row, and one UPDATE is built and
                ' executed per row, so n matching rows mean n separate statements.
                While RS1.Read

                    ' The SET list is rebuilt from scratch for each row, starting with this
                    ' prefix. Only the leading J0011 entry has no comma, so any new entry added
                    ' after it must start with one.
                    Dim msg As String = "UPDATE JISY081 SET "

                    ' Refer2 receives a table, a column or aggregate expression, a where condition
                    ' and "" as its last argument, and its return value is concatenated unquoted
                    ' into the SET clause. The condition comes from the current row: NENDO quoted,
                    ' TCD and HCD bare, DIV = 01. For NENDO Y, TCD 13 and HCD 7 it reads "NENDO =
                    ' 'Y' And TCD = 13 And HCD = 7 And DIV = 01".
                    msg += " J0011 =  " & Refer2("算出表C", "T11", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0012 =  " & Refer2("算出表C", "T12", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    ' Concatenating the Integer 0 yields the text "0", so J0014 and J0015 are
                    ' reset to zero on every pass, without consulting any source table.
                    msg += ",J0014 =  " & 0
                    msg += ",J0015 =  " & 0
                    ' J0016 reads T14 and J0017 reads T15, and J0013 is not set, so in this block
                    ' the J-number and T-number do not line up one to one.
                    msg += ",J0016 =  " & Refer2("算出表C", "T14", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0017 =  " & Refer2("算出表C", "T15", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    ' The 附表分解F lookups return sums rather than a single column, restricted to
                    ' rows whose 給付割合 is not 0. This block uses 療食区分 = 1 with 該当１号２号区分 = 2, and
                    ' F0001, F0002, F0005 and F0006 feed J0031, J0032, J0036 and J0037.
                    msg += ",J0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")

                    msg += ",J0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    msg += ",J0034 =  " & 0
                    msg += ",J0035 =  " & 0
                    msg += ",J0036 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")

                    msg += ",J0037 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")

                    ' These are the same four sums as the J003x block but with 該当１号２号区分 = 4. J0051
                    ' pairs with J0031, J0052 with J0032, J0056 with J0036 and J0057 with J0037,
                    ' differing only in that code.
                    msg += ",J0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")

                    msg += ",J0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")

                    msg += ",J0054 =  " & 0
                    msg += ",J0055 =  " & 0

                    msg += ",J0056 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")

                    msg += ",J0057 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")

                    ' Back to 算出表C: T211, T212 and T214 feed J0071, J0072 and J0076, and J0075 is
                    ' zeroed.
                    msg += ",J0071 =  " & Refer2("算出表C", "T211", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0072 =  " & Refer2("算出表C", "T212", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0075 =  " & 0
                    msg += ",J0076 =  " & Refer2("算出表C", "T214", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")

                    ' The 療食区分 = 2 blocks take only three sums (F0001, F0002, F0005) and zero one
                    ' column. This block uses 該当１号２号区分 = 2 and writes J0091, J0092 and J0096.
                    msg += ",J0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    msg += ",J0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    msg += ",J0095 =  " & 0
                    msg += ",J0096 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")

                    ' The same three sums with 該当１号２号区分 = 4, writing J0111, J0112 and J0116.
                    msg += ",J0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    msg += ",J0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    msg += ",J0115 =  " & 0
                    msg += ",J0116 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' T411, T412, T414 and T415 map to J0141, J0142, J0146 and J0147, repeating
                    ' the T11 to T15 pattern of the first block with J0144 and J0145 zeroed.
                    msg += ",J0141 =  " & Refer2("算出表C", "T411", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0142 =  " & Refer2("算出表C", "T412", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0144 =  " & 0
                    msg += ",J0145 =  " & 0
                    msg += ",J0146 =  " & Refer2("算出表C", "T414", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0147 =  " & Refer2("算出表C", "T415", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    ' T511, T512, T514 and T515 fill J0171, J0172, J0176 and J0177, with J0175
                    ' zeroed in between.
                    msg += ",J0171 =  " & Refer2("算出表C", "T511", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0172 =  " & Refer2("算出表C", "T512", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0175 =  " & 0
                    msg += ",J0176 =  " & Refer2("算出表C", "T514", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")
                    msg += ",J0177 =  " & Refer2("算出表C", "T515", "NENDO = '" & RS1("tb1_NENDO") & "' And TCD = " & RS1("tb1_TCD") & " And HCD = " & RS1("tb1_HCD") & " And DIV = 01", "")

                    ' The update targets PKSEQ rather than repeating the year and code filter, so
                    ' each statement is limited to rows sharing the current row's PKSEQ.
                    msg += " where PKSEQ = " & RS1("tb1_PKSEQ") & ";"
                    ' This runs before the next Read, so each row's update executes while RS1 is
                    ' still open on the same table.
                    _database.ExecuteSql(msg, -1)
                End While
            End If

            実更71転 = True

        Catch ex As Exception

            ' Wraps any failure, including ones thrown by Refer2 or ExecuteSql, with the method
            ' name in front of the message and the original kept as InnerException. Callers
            ' therefore see an exception rather than a False return.
            Throw New Exception("実更71転 " & ex.Message, ex)

        Finally

            ' RS1 is Nothing when ExecuteSql2 threw, so this check keeps Finally from calling
            ' Dispose on a null reference.
            If RS1 IsNot Nothing Then
                RS1.Dispose()
            End If

        End Try

    End Function


End Class
