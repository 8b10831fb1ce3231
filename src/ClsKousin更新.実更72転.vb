' Rewrites computed columns on the JISY0812 rows that match the class's FiscalYear,
' PrefectureNumber and InsurerNumber. A reader walks those rows. For each row an UPDATE is built
' whose values come from Refer2 lookups against 算出表C and 附表分解F, filtered by that row's own NENDO,
' TCD and HCD with DIV = 02. Every written J column ending in 5 is set to 0. Each UPDATE runs
' through _database before the next row is read, keyed by PKSEQ, and failures are wrapped with the
' method name and rethrown.
Option Explicit On
Option Strict Off

Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ClsKousin更新




    ''' <summary>
    ''' Returns True once every matched row has been updated, including when no row matches. Because
    ''' the Catch always rethrows, a failure reaches the caller as an exception, never as False.
    ''' </summary>
    Public Function 実更72転() As Boolean

        ' Declared outside the Try so the Finally block can see it; it stays Nothing if
        ' ExecuteSql2 itself throws.
        Dim rd As OdbcDataReader = Nothing

        実更72転 = False

        ' The select list names most J columns of JISY0812, each aliased with a tb1_ prefix, but
        ' the loop reads only tb1_PKSEQ, tb1_NENDO, tb1_TCD and tb1_HCD. The loop looks values up
        ' by these aliases, so renaming one here needs the same change where it is read.
        Dim sql As String = "select "

        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.J0001 as tb1_J0001"

        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0012 as tb1_J0012"
        sql += ",tb1.J0013 as tb1_J0013"
        sql += ",tb1.J0015 as tb1_J0015"
        sql += ",tb1.J0016 as tb1_J0016"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += ",tb1.J0018 as tb1_J0018"
        sql += ",tb1.J0019 as tb1_J0019"
        sql += ",tb1.J0021 as tb1_J0021"
        sql += ",tb1.J0022 as tb1_J0022"
        sql += ",tb1.J0023 as tb1_J0023"
        sql += ",tb1.J0025 as tb1_J0025"
        sql += ",tb1.J0026 as tb1_J0026"
        sql += ",tb1.J0027 as tb1_J0027"
        sql += ",tb1.J0028 as tb1_J0028"
        sql += ",tb1.J0029 as tb1_J0029"

        sql += ",tb1.J0031 as tb1_J0031"
        sql += ",tb1.J0032 as tb1_J0032"
        sql += ",tb1.J0033 as tb1_J0033"
        sql += ",tb1.J0035 as tb1_J0035"
        sql += ",tb1.J0036 as tb1_J0036"
        sql += ",tb1.J0037 as tb1_J0037"
        sql += ",tb1.J0038 as tb1_J0038"
        sql += ",tb1.J0039 as tb1_J0039"
        sql += ",tb1.J0041 as tb1_J0041"
        sql += ",tb1.J0042 as tb1_J0042"
        sql += ",tb1.J0043 as tb1_J0043"
        sql += ",tb1.J0045 as tb1_J0045"
        sql += ",tb1.J0046 as tb1_J0046"
        sql += ",tb1.J0047 as tb1_J0047"
        sql += ",tb1.J0048 as tb1_J0048"
        sql += ",tb1.J0049 as tb1_J0049"

        sql += ",tb1.J0051 as tb1_J0051"
        sql += ",tb1.J0052 as tb1_J0052"
        sql += ",tb1.J0053 as tb1_J0053"
        sql += ",tb1.J0055 as tb1_J0055"
        sql += ",tb1.J0056 as tb1_J0056"
        sql += ",tb1.J0057 as tb1_J0057"
        sql += ",tb1.J0058 as tb1_J0058"
        sql += ",tb1.J0059 as tb1_J0059"
        sql += ",tb1.J0061 as tb1_J0061"
        sql += ",tb1.J0062 as tb1_J0062"

        sql += ",tb1.J0071 as tb1_J0071"
        sql += ",tb1.J0072 as tb1_J0072"
        sql += ",tb1.J0073 as tb1_J0073"
        sql += ",tb1.J0075 as tb1_J0075"
        sql += ",tb1.J0076 as tb1_J0076"
        sql += ",tb1.J0078 as tb1_J0078"
        sql += ",tb1.J0079 as tb1_J0079"
        sql += ",tb1.J0081 as tb1_J0081"
        sql += ",tb1.J0082 as tb1_J0082"
        sql += ",tb1.J0083 as tb1_J0083"
        sql += ",tb1.J0085 as tb1_J0085"
        sql += ",tb1.J0086 as tb1_J0086"
        sql += ",tb1.J0088 as tb1_J0088"
        sql += ",tb1.J0089 as tb1_J0089"

        sql += ",tb1.J0091 as tb1_J0091"
        sql += ",tb1.J0092 as tb1_J0092"
        sql += ",tb1.J0093 as tb1_J0093"
        sql += ",tb1.J0095 as tb1_J0095"
        sql += ",tb1.J0096 as tb1_J0096"
        sql += ",tb1.J0098 as tb1_J0098"
        sql += ",tb1.J0099 as tb1_J0099"
        sql += ",tb1.J0101 as tb1_J0101"
        sql += ",tb1.J0102 as tb1_J0102"
        sql += ",tb1.J0103 as tb1_J0103"
        sql += ",tb1.J0105 as tb1_J0105"
        sql += ",tb1.J0106 as tb1_J0106"
        sql += ",tb1.J0108 as tb1_J0108"
        sql += ",tb1.J0109 as tb1_J0109"

        sql += ",tb1.J0111 as tb1_J0111"
        sql += ",tb1.J0112 as tb1_J0112"
        sql += ",tb1.J0113 as tb1_J0113"
        sql += ",tb1.J0115 as tb1_J0115"
        sql += ",tb1.J0116 as tb1_J0116"
        sql += ",tb1.J0118 as tb1_J0118"
        sql += ",tb1.J0119 as tb1_J0119"
        sql += ",tb1.J0121 as tb1_J0121"
        sql += ",tb1.J0122 as tb1_J0122"

        sql += ",tb1.J0131 as tb1_J0131"
        sql += ",tb1.J0132 as tb1_J0132"
        sql += ",tb1.J0133 as tb1_J0133"
        sql += ",tb1.J0135 as tb1_J0135"
        sql += ",tb1.J0136 as tb1_J0136"
        sql += ",tb1.J0137 as tb1_J0137"
        sql += ",tb1.J0138 as tb1_J0138"
        sql += ",tb1.J0139 as tb1_J0139"
        sql += ",tb1.J0141 as tb1_J0141"
        sql += ",tb1.J0142 as tb1_J0142"
        sql += ",tb1.J0143 as tb1_J0143"
        sql += ",tb1.J0145 as tb1_J0145"
        sql += ",tb1.J0146 as tb1_J0146"
        sql += ",tb1.J0147 as tb1_J0147"
        sql += ",tb1.J0148 as tb1_J0148"
        sql += ",tb1.J0149 as tb1_J0149"
        sql += ",tb1.J0151 as tb1_J0151"
        sql += ",tb1.J0152 as tb1_J0152"

        sql += ",tb1.J0161 as tb1_J0161"
        sql += ",tb1.J0162 as tb1_J0162"
        sql += ",tb1.J0163 as tb1_J0163"
        sql += ",tb1.J0165 as tb1_J0165"
        sql += ",tb1.J0166 as tb1_J0166"
        sql += ",tb1.J0167 as tb1_J0167"
        sql += ",tb1.J0168 as tb1_J0168"
        sql += ",tb1.J0171 as tb1_J0171"
        sql += ",tb1.J0172 as tb1_J0172"
        sql += ",tb1.J0173 as tb1_J0173"
        sql += ",tb1.J0175 as tb1_J0175"
        sql += ",tb1.J0176 as tb1_J0176"
        sql += ",tb1.J0177 as tb1_J0177"
        sql += ",tb1.J0178 as tb1_J0178"
        sql += ",tb1.J0179 as tb1_J0179"
        sql += ",tb1.J0181 as tb1_J0181"
        sql += ",tb1.J0182 as tb1_J0182"

        sql += ",tb1.J0191 as tb1_J0191"
        sql += ",tb1.J0192 as tb1_J0192"
        sql += ",tb1.J0193 as tb1_J0193"

        sql += " from JISY0812 as tb1"

        ' FiscalYear is quoted, with any single quote doubled, so it stays inside the string
        ' literal. PrefectureNumber and InsurerNumber are appended unquoted via ToString and so
        ' are compared as numbers; for example, TCD 13 and HCD 101 give "tb1.TCD = 13 and tb1.HCD
        ' = 101;".
        sql += " where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try

            rd = _database.ExecuteSql2(sql, -1)

            ' When nothing matches, the loop is skipped and the method still reports True, so an
            ' empty selection is not an error.
            If rd.HasRows = True Then

                ' Each pass consumes one row, and that row's UPDATE runs while the reader is still
                ' open, so the order is read, build, execute, then read again.
                Do Until rd.Read = False

                    ' Refer2's result is spliced in as raw text, so whatever it returns becomes
                    ' the SQL value for that column. The trailing "" argument is the same in every
                    ' call.
                    Dim str更新 As String = "UPDATE JISY0812 SET "

                    ' Every lookup filter repeats the current row's keys; for a row with NENDO
                    ' 'A', TCD 13 and HCD 101 it reads "NENDO = 'A' And TCD = 13 And HCD = 101 And
                    ' DIV = 02". Source suffixes map onto target digits: T11, T12, T14 and T15
                    ' fill J0011, J0012, J0016 and J0017. J0013 is skipped, and J0015 gets the
                    ' fixed zero below.
                    str更新 += " J0011 =  " & Refer2("算出表C", "T11", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0012 =  " & Refer2("算出表C", "T12", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0015 =  " & 0
                    str更新 += ",J0016 =  " & Refer2("算出表C", "T14", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0017 =  " & Refer2("算出表C", "T15", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")

                    ' These 附表分解F groups sum F0001, F0002, F0005 and F0006 into the columns ending
                    ' 1, 2, 6 and 7, restricted to 療食区分 = 1 and non-zero 給付割合. 該当１号２号区分 = 2 feeds
                    ' J003x and 4 feeds J005x, so the two blocks differ only in that filter value.
                    str更新 += ",J0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    str更新 += ",J0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    str更新 += ",J0035 =  " & 0
                    str更新 += ",J0036 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    str更新 += ",J0037 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    str更新 += ",J0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    str更新 += ",J0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    str更新 += ",J0055 =  " & 0
                    str更新 += ",J0056 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    str更新 += ",J0057 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")

                    ' This 算出表C group stops at T214, so J0077 is not written. The J001x, J014x and
                    ' J017x groups, by contrast, take a fifth source into the column ending 7.
                    str更新 += ",J0071 =  " & Refer2("算出表C", "T211", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0072 =  " & Refer2("算出表C", "T212", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0075 =  " & 0
                    str更新 += ",J0076 =  " & Refer2("算出表C", "T214", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")

                    ' With 療食区分 = 2, only F0001, F0002 and F0005 are summed, so J0097 and J0117
                    ' keep their stored values. 該当１号２号区分 2 and 4 again split the block into J009x
                    ' and J011x.
                    str更新 += ",J0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    str更新 += ",J0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    str更新 += ",J0095 =  " & 0
                    str更新 += ",J0096 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")

                    str更新 += ",J0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    str更新 += ",J0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    str更新 += ",J0115 =  " & 0
                    str更新 += ",J0116 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")

                    ' The J014x and J017x groups repeat the J001x pattern using the T41x and T51x
                    ' sources: suffixes 1, 2, 4 and 5 land in target digits 1, 2, 6 and 7.
                    str更新 += ",J0141 =  " & Refer2("算出表C", "T411", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0142 =  " & Refer2("算出表C", "T412", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0145 =  " & 0
                    str更新 += ",J0146 =  " & Refer2("算出表C", "T414", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0147 =  " & Refer2("算出表C", "T415", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")

                    str更新 += ",J0171 =  " & Refer2("算出表C", "T511", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0172 =  " & Refer2("算出表C", "T512", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0175 =  " & 0
                    str更新 += ",J0176 =  " & Refer2("算出表C", "T514", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")
                    str更新 += ",J0177 =  " & Refer2("算出表C", "T515", "NENDO = '" & rd("tb1_NENDO") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 02", "")


                    ' PKSEQ limits the update to the row just read, so the statement touches one
                    ' row even if several rows share NENDO, TCD and HCD.
                    str更新 += " where PKSEQ = " & rd("tb1_PKSEQ") & ";"

                    ' Each row's statement is executed before the next Read. A failure part-way
                    ' through therefore leaves the earlier rows already sent for update.
                    Call _database.ExecuteSql(str更新, -1)

                Loop

            End If

            実更72転 = True

        Catch ex As Exception

            ' Prefixing the method name shows which step failed. Passing ex as the inner exception
            ' keeps the original exception's type and stack for the caller.
            Throw New Exception("実更72転 " & ex.Message, ex)

        Finally

            ' Runs on both success and failure. The IsNot Nothing check covers the case where
            ' ExecuteSql2 threw before a reader existed.
            If rd IsNot Nothing Then rd.Dispose()

        End Try

    End Function


End Class
