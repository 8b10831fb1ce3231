' Recomputes selected columns of the JISY0814 rows that match the current FiscalYear,
' PrefectureNumber and InsurerNumber. It reads those rows first, then for each one builds and runs
' an UPDATE keyed on PKSEQ. Each new value comes from Refer2 lookups against 算出表C and sums over
' 附表分解F, all restricted to DIV = 04 and to the row's own NENDO, TCD and HCD, or from a literal
' zero. The update for each row is issued through _database.ExecuteSql while the reader from
' ExecuteSql2 is still open on the select. Errors are rethrown with the method name prefixed, and
' the reader is disposed in Finally.
Imports System.Data.Odbc

Partial Public Class ClsKousin更新
    Public Function 実更74転() As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim myReader As OdbcDataReader = Nothing
        Dim moji As String
        ' Stays False until the Try body completes; because the Catch always throws, the method in
        ' practice either returns True or raises an exception.
        Dim rtn As Boolean = False

        ' The tb1_ aliases are the names the loop uses to index the reader, so renaming a column
        ' here means changing every myReader("tb1_...") lookup below.
        Dim q = "select "
        q &= " tb1.PKSEQ as tb1_PKSEQ"
        q &= ",tb1.NENDO as tb1_NENDO"
        q &= ",tb1.TCD as tb1_TCD"
        q &= ",tb1.HCD as tb1_HCD"
        q &= ",tb1.J0001 as tb1_J0001"
        q &= ",tb1.J0011 as tb1_J0011"
        q &= ",tb1.J0012 as tb1_J0012"
        q &= ",tb1.J0013 as tb1_J0013"
        q &= ",tb1.J0015 as tb1_J0015"
        q &= ",tb1.J0016 as tb1_J0016"
        q &= ",tb1.J0017 as tb1_J0017"
        q &= ",tb1.J0018 as tb1_J0018"
        q &= ",tb1.J0019 as tb1_J0019"
        q &= ",tb1.J0021 as tb1_J0021"
        q &= ",tb1.J0022 as tb1_J0022"
        q &= ",tb1.J0023 as tb1_J0023"
        q &= ",tb1.J0025 as tb1_J0025"
        q &= ",tb1.J0026 as tb1_J0026"
        q &= ",tb1.J0027 as tb1_J0027"
        q &= ",tb1.J0028 as tb1_J0028"
        q &= ",tb1.J0029 as tb1_J0029"
        q &= ",tb1.J0031 as tb1_J0031"
        q &= ",tb1.J0032 as tb1_J0032"
        q &= ",tb1.J0033 as tb1_J0033"
        q &= ",tb1.J0035 as tb1_J0035"
        q &= ",tb1.J0036 as tb1_J0036"
        q &= ",tb1.J0037 as tb1_J0037"
        q &= ",tb1.J0038 as tb1_J0038"
        q &= ",tb1.J0039 as tb1_J0039"
        q &= ",tb1.J0041 as tb1_J0041"
        q &= ",tb1.J0042 as tb1_J0042"
        q &= ",tb1.J0043 as tb1_J0043"
        q &= ",tb1.J0045 as tb1_J0045"
        q &= ",tb1.J0046 as tb1_J0046"
        q &= ",tb1.J0047 as tb1_J0047"
        q &= ",tb1.J0048 as tb1_J0048"
        q &= ",tb1.J0049 as tb1_J0049"
        q &= ",tb1.J0051 as tb1_J0051"
        q &= ",tb1.J0052 as tb1_J0052"
        q &= ",tb1.J0053 as tb1_J0053"
        q &= ",tb1.J0055 as tb1_J0055"
        q &= ",tb1.J0056 as tb1_J0056"
        q &= ",tb1.J0057 as tb1_J0057"
        q &= ",tb1.J0058 as tb1_J0058"
        q &= ",tb1.J0059 as tb1_J0059"
        q &= ",tb1.J0061 as tb1_J0061"
        q &= ",tb1.J0062 as tb1_J0062"
        q &= ",tb1.J0071 as tb1_J0071"
        q &= ",tb1.J0072 as tb1_J0072"
        q &= ",tb1.J0073 as tb1_J0073"
        q &= ",tb1.J0075 as tb1_J0075"
        q &= ",tb1.J0076 as tb1_J0076"
        q &= ",tb1.J0078 as tb1_J0078"
        q &= ",tb1.J0079 as tb1_J0079"
        q &= ",tb1.J0081 as tb1_J0081"
        q &= ",tb1.J0082 as tb1_J0082"
        q &= ",tb1.J0083 as tb1_J0083"
        q &= ",tb1.J0085 as tb1_J0085"
        q &= ",tb1.J0086 as tb1_J0086"
        q &= ",tb1.J0088 as tb1_J0088"
        q &= ",tb1.J0089 as tb1_J0089"
        q &= ",tb1.J0091 as tb1_J0091"
        q &= ",tb1.J0092 as tb1_J0092"
        q &= ",tb1.J0093 as tb1_J0093"
        q &= ",tb1.J0095 as tb1_J0095"
        q &= ",tb1.J0096 as tb1_J0096"
        q &= ",tb1.J0098 as tb1_J0098"
        q &= ",tb1.J0099 as tb1_J0099"
        q &= ",tb1.J0101 as tb1_J0101"
        q &= ",tb1.J0102 as tb1_J0102"
        q &= ",tb1.J0103 as tb1_J0103"
        q &= ",tb1.J0105 as tb1_J0105"
        q &= ",tb1.J0106 as tb1_J0106"
        q &= ",tb1.J0108 as tb1_J0108"
        q &= ",tb1.J0109 as tb1_J0109"
        q &= ",tb1.J0111 as tb1_J0111"
        q &= ",tb1.J0112 as tb1_J0112"
        q &= ",tb1.J0113 as tb1_J0113"
        q &= ",tb1.J0115 as tb1_J0115"
        q &= ",tb1.J0116 as tb1_J0116"
        q &= ",tb1.J0118 as tb1_J0118"
        q &= ",tb1.J0119 as tb1_J0119"
        q &= ",tb1.J0121 as tb1_J0121"
        q &= ",tb1.J0122 as tb1_J0122"
        q &= ",tb1.J0131 as tb1_J0131"
        q &= ",tb1.J0132 as tb1_J0132"
        q &= ",tb1.J0133 as tb1_J0133"
        q &= ",tb1.J0135 as tb1_J0135"
        q &= ",tb1.J0136 as tb1_J0136"
        q &= ",tb1.J0137 as tb1_J0137"
        q &= ",tb1.J0138 as tb1_J0138"
        q &= ",tb1.J0139 as tb1_J0139"
        q &= ",tb1.J0141 as tb1_J0141"
        q &= ",tb1.J0142 as tb1_J0142"
        q &= ",tb1.J0143 as tb1_J0143"
        q &= ",tb1.J0145 as tb1_J0145"
        q &= ",tb1.J0146 as tb1_J0146"
        q &= ",tb1.J0147 as tb1_J0147"
        q &= ",tb1.J0148 as tb1_J0148"
        q &= ",tb1.J0149 as tb1_J0149"
        q &= ",tb1.J0151 as tb1_J0151"
        q &= ",tb1.J0152 as tb1_J0152"
        q &= ",tb1.J0161 as tb1_J0161"
        q &= ",tb1.J0162 as tb1_J0162"
        q &= ",tb1.J0163 as tb1_J0163"
        q &= ",tb1.J0165 as tb1_J0165"
        q &= ",tb1.J0166 as tb1_J0166"
        q &= ",tb1.J0167 as tb1_J0167"
        q &= ",tb1.J0168 as tb1_J0168"
        q &= ",tb1.J0171 as tb1_J0171"
        q &= ",tb1.J0172 as tb1_J0172"
        q &= ",tb1.J0173 as tb1_J0173"
        q &= ",tb1.J0175 as tb1_J0175"
        q &= ",tb1.J0176 as tb1_J0176"
        q &= ",tb1.J0177 as tb1_J0177"
        q &= ",tb1.J0178 as tb1_J0178"
        q &= ",tb1.J0179 as tb1_J0179"
        q &= ",tb1.J0181 as tb1_J0181"
        q &= ",tb1.J0182 as tb1_J0182"
        q &= ",tb1.J0191 as tb1_J0191"
        q &= ",tb1.J0192 as tb1_J0192"
        q &= ",tb1.J0193 as tb1_J0193"
        q &= " from JISY0814 as tb1"
        ' The filter is built by concatenation: NENDO is wrapped in quotes as text, while TCD and
        ' HCD are placed unquoted as numbers, for example NENDO = 'value' and TCD = 13 and HCD =
        ' 5.
        q &= " where tb1.NENDO =  '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try

            myReader = _database.ExecuteSql2(q, -1)

            ' With no matching rows the loop is skipped, yet rtn is still set to True, so an empty
            ' result counts as success.
            If myReader.HasRows = True Then
                ' Loops while Read returns True, so each selected row is visited exactly once and
                ' the loop ends when Read returns False.
                Do Until myReader.Read <> True

                    ' Every SET value is appended without quotes, so the text returned by Refer2
                    ' goes straight into the SQL as that column's value. The WHERE arguments
                    ' passed to Refer2 reuse this row's NENDO in quotes and TCD and HCD unquoted,
                    ' matching the outer select.
                    moji = "UPDATE JISY0814 SET "
                    ' J0011, J0012, J0016 and J0017 take columns T11, T12, T14 and T15 from the
                    ' 算出表C row with the same NENDO, TCD and HCD and DIV = 04.
                    moji &= " J0011 =  " & Refer2("算出表C", "T11", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0012 =  " & Refer2("算出表C", "T12", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    ' J0015 is always written as 0 rather than looked up; concatenating the
                    ' integer yields the text "0".
                    moji &= ",J0015 =  " & 0
                    moji &= ",J0016 =  " & Refer2("算出表C", "T14", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0017 =  " & Refer2("算出表C", "T15", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    ' J0031, J0032, J0036 and J0037 are the sums of F0001, F0002, F0005 and F0006
                    ' over 附表分解F rows with 療食区分 = 1, 該当１号２号区分 of 1 or 2, and a non-zero 給付割合;
                    ' J0035 is set to 0.
                    moji &= ",J0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    moji &= ",J0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    moji &= ",J0035 =  " & 0
                    moji &= ",J0036 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    moji &= ",J0037 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    ' This is the same set of four sums as the J0031 group but for 該当１号２号区分 3 or
                    ' 4, written to J0051, J0052, J0056 and J0057, with J0055 set to 0.
                    moji &= ",J0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    moji &= ",J0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    moji &= ",J0055 =  " & 0
                    moji &= ",J0056 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    moji &= ",J0057 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    ' This group has only three lookups: T211, T212 and T214 go to J0071, J0072
                    ' and J0076, and J0075 is set to 0.
                    moji &= ",J0071 =  " & Refer2("算出表C", "T211", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0072 =  " & Refer2("算出表C", "T212", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0075 =  " & 0
                    moji &= ",J0076 =  " & Refer2("算出表C", "T214", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    ' For 療食区分 = 2 only F0001, F0002 and F0005 are summed. 該当１号２号区分 1 or 2 fills
                    ' J0091, J0092 and J0096, and 3 or 4 fills J0111, J0112 and J0116; J0095 and
                    ' J0115 are set to 0.
                    moji &= ",J0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    moji &= ",J0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    moji &= ",J0095 =  " & 0
                    moji &= ",J0096 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(1,2) And 給付割合<>0", "")
                    moji &= ",J0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    moji &= ",J0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    moji &= ",J0115 =  " & 0
                    moji &= ",J0116 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(3,4) And 給付割合<>0", "")
                    ' T411, T412, T414 and T415 fill J0141, J0142, J0146 and J0147, and T511,
                    ' T512, T514 and T515 fill J0171, J0172, J0176 and J0177; J0145 and J0175 are
                    ' set to 0.
                    moji &= ",J0141 =  " & Refer2("算出表C", "T411", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0142 =  " & Refer2("算出表C", "T412", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0145 =  " & 0
                    moji &= ",J0146 =  " & Refer2("算出表C", "T414", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0147 =  " & Refer2("算出表C", "T415", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0171 =  " & Refer2("算出表C", "T511", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0172 =  " & Refer2("算出表C", "T512", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0175 =  " & 0
                    moji &= ",J0176 =  " & Refer2("算出表C", "T514", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")
                    moji &= ",J0177 =  " & Refer2("算出表C", "T515", "NENDO = '" & myReader("tb1_NENDO") & "' And TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And DIV = 04", "")

                    ' Restricting by PKSEQ makes the update touch only the row just read. Because
                    ' both operands are strings, += concatenates here the same way &= does.
                    moji += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' Each row's update is sent before the next Read. If one fails, the loop stops
                    ' at that row, and updates already sent for earlier rows are not undone by
                    ' anything in this method.
                    _database.ExecuteSql(moji, -1)

                Loop
            Else
                '全てのデータが出力対象外の場合
            End If
            ' Reached after the loop finishes or when the select returned nothing.
            rtn = True

            ' Leaves the Try block, skipping the Catch; the Finally block still runs before the
            ' Return.
            Exit Try
        Catch ex As Exception
            ' Prefixes the message with the method name so the failing step can be identified, and
            ' keeps the original exception as InnerException.
            Throw New Exception("実更74転 " & ex.Message, ex)
        Finally
            ' Runs on both the success path and the error path, so the reader is released whether
            ' the loop completes or throws.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        ' On the normal path this is True; the False initial value is only the default before the
        ' Try body completes.
        Return rtn
    End Function

End Class
