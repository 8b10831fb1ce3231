' Recomputes the totals stored in HENY08003 for one fiscal year, prefecture number and insurer
' number. Each matching row is read, nine of its columns are refilled from 附表分解F lookups, and six
' columns are carried over unchanged. H2204 is then set to the sum of all fifteen, and the row is
' rewritten by its PKSEQ. The select must return every column the lookups and the UPDATE read,
' because both index the reader by the tb1_ aliases.
Imports System.Data.Odbc

Partial Public Class ClsKousin更新
    ''' <summary>
    ''' Returns True once every matching row has been rewritten, including when no rows match. Any
    ''' failure is rethrown instead of returning False.
    ''' </summary>
    Public Function 変更7A転3() As Boolean

        ' Declared outside the Try so the Finally block can dispose it whichever way the method
        ' exits.
        Dim Dr1 As OdbcDataReader = Nothing
        変更7A転3 = False

        Dim SS As String

        SS = ""
        ' Each column is aliased with a tb1_ prefix, and the loop below reads fields only by these
        ' alias names.
        SS = "select "

        ' H204101 to H204109 supply the F0007 key for the nine lookups, one position each; H204401
        ' to H204415 are the columns being rewritten.
        SS &= " tb1.PKSEQ as tb1_PKSEQ"
        SS &= ",tb1.H204101 as tb1_H204101"
        SS &= ",tb1.H204102 as tb1_H204102"
        SS &= ",tb1.H204103 as tb1_H204103"
        SS &= ",tb1.H204104 as tb1_H204104"
        SS &= ",tb1.H204105 as tb1_H204105"
        SS &= ",tb1.H204106 as tb1_H204106"
        SS &= ",tb1.H204107 as tb1_H204107"
        SS &= ",tb1.H204108 as tb1_H204108"
        SS &= ",tb1.H204109 as tb1_H204109"
        SS &= ",tb1.H204401 as tb1_H204401"
        SS &= ",tb1.H204402 as tb1_H204402"
        SS &= ",tb1.H204403 as tb1_H204403"
        SS &= ",tb1.H204404 as tb1_H204404"
        SS &= ",tb1.H204405 as tb1_H204405"
        SS &= ",tb1.H204406 as tb1_H204406"
        SS &= ",tb1.H204407 as tb1_H204407"
        SS &= ",tb1.H204408 as tb1_H204408"
        SS &= ",tb1.H204409 as tb1_H204409"
        SS &= ",tb1.H204410 as tb1_H204410"
        SS &= ",tb1.H204411 as tb1_H204411"
        SS &= ",tb1.H204412 as tb1_H204412"
        SS &= ",tb1.H204413 as tb1_H204413"
        SS &= ",tb1.H204414 as tb1_H204414"
        SS &= ",tb1.H204415 as tb1_H204415"

        ' Each position n from 1 to 9 has three codes, H20020n, H20030n and H20040n, matched
        ' against 大CD, 中CD and 小CD. For example, H200203, H200303 and H200403 key the third
        ' lookup.
        SS &= ",tb1.H200201 as tb1_H200201"
        SS &= ",tb1.TCD as tb1_TCD"
        SS &= ",tb1.HCD as tb1_HCD"
        SS &= ",tb1.NENDO as tb1_NENDO"
        SS &= ",tb1.H200301 as tb1_H200301"
        SS &= ",tb1.H200401 as tb1_H200401"
        SS &= ",tb1.H200202 as tb1_H200202"
        SS &= ",tb1.H200302 as tb1_H200302"
        SS &= ",tb1.H200402 as tb1_H200402"
        SS &= ",tb1.H200203 as tb1_H200203"
        SS &= ",tb1.H200303 as tb1_H200303"
        SS &= ",tb1.H200403 as tb1_H200403"
        SS &= ",tb1.H200204 as tb1_H200204"
        SS &= ",tb1.H200304 as tb1_H200304"
        SS &= ",tb1.H200404 as tb1_H200404"
        SS &= ",tb1.H200205 as tb1_H200205"
        SS &= ",tb1.H200305 as tb1_H200305"
        SS &= ",tb1.H200405 as tb1_H200405"
        SS &= ",tb1.H200206 as tb1_H200206"
        SS &= ",tb1.H200306 as tb1_H200306"
        SS &= ",tb1.H200406 as tb1_H200406"
        SS &= ",tb1.H200207 as tb1_H200207"
        SS &= ",tb1.H200307 as tb1_H200307"
        SS &= ",tb1.H200407 as tb1_H200407"
        SS &= ",tb1.H200208 as tb1_H200208"
        SS &= ",tb1.H200308 as tb1_H200308"
        SS &= ",tb1.H200408 as tb1_H200408"
        SS &= ",tb1.H200209 as tb1_H200209"
        SS &= ",tb1.H200309 as tb1_H200309"
        SS &= ",tb1.H200409 as tb1_H200409"
        ' H2204 is selected but never read below; the UPDATE overwrites it with a freshly computed
        ' sum.
        SS &= ",tb1.H2204 as tb1_H2204"
        SS &= " from HENY08003 as tb1"
        ' FiscalYear is compared as a quoted string, while the prefecture and insurer numbers go
        ' in unquoted as numbers. The lookup filters below follow the same quoting for NENDO, TCD
        ' and HCD.
        SS &= " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try

            ' The reader stays open while the loop issues UPDATE statements through the same
            ' _database object.
            Dr1 = _database.ExecuteSql2(SS, -1)

            ' With no matching rows the loop is skipped and the function still reports success.
            If Dr1.HasRows = True Then

                While Dr1.Read

                    ' If the 大CD source is blank, or the lookup yields 0, the value is 0;
                    ' otherwise it is the 地単被保険者数 value Refer2 returns for that row's TCD, HCD,
                    ' NENDO and three codes, with DIV = 2, 療食区分 = 1 and F0007 = H204101. VB's And
                    ' does not short-circuit, so the first Refer2 call runs even when the code is
                    ' blank. The same lookup then runs again to produce the value.
                    Dim wH204401 As Decimal = If((Dr1("tb1_H200201") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200201") & "' And 中CD = '" & Dr1("tb1_H200301") & "' And 小CD = '" & Dr1("tb1_H200401") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204101") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200201") & "' And 中CD = '" & Dr1("tb1_H200301") & "' And 小CD = '" & Dr1("tb1_H200401") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204101") & "'", ""), 0)

                    ' Positions 2 to 9 repeat the pattern above with the digit shifted. For
                    ' example, wH204402 uses H200202, H200302, H200402 and F0007 = H204102.
                    ' Changing one lookup means editing both calls in its expression.
                    Dim wH204402 As Decimal = If((Dr1("tb1_H200202") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200202") & "' And 中CD = '" & Dr1("tb1_H200302") & "' And 小CD = '" & Dr1("tb1_H200402") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204102") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200202") & "' And 中CD = '" & Dr1("tb1_H200302") & "' And 小CD = '" & Dr1("tb1_H200402") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204102") & "'", ""), 0)

                    Dim wH204403 As Decimal = If((Dr1("tb1_H200203") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200203") & "' And 中CD = '" & Dr1("tb1_H200303") & "' And 小CD = '" & Dr1("tb1_H200403") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204103") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200203") & "' And 中CD = '" & Dr1("tb1_H200303") & "' And 小CD = '" & Dr1("tb1_H200403") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204103") & "'", ""), 0)

                    Dim wH204404 As Decimal = If((Dr1("tb1_H200204") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200204") & "' And 中CD = '" & Dr1("tb1_H200304") & "' And 小CD = '" & Dr1("tb1_H200404") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204104") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200204") & "' And 中CD = '" & Dr1("tb1_H200304") & "' And 小CD = '" & Dr1("tb1_H200404") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204104") & "'", ""), 0)

                    Dim wH204405 As Decimal = If((Dr1("tb1_H200205") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200205") & "' And 中CD = '" & Dr1("tb1_H200305") & "' And 小CD = '" & Dr1("tb1_H200405") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204105") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200205") & "' And 中CD = '" & Dr1("tb1_H200305") & "' And 小CD = '" & Dr1("tb1_H200405") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204105") & "'", ""), 0)

                    Dim wH204406 As Decimal = If((Dr1("tb1_H200206") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200206") & "' And 中CD = '" & Dr1("tb1_H200306") & "' And 小CD = '" & Dr1("tb1_H200406") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204106") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200206") & "' And 中CD = '" & Dr1("tb1_H200306") & "' And 小CD = '" & Dr1("tb1_H200406") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204106") & "'", ""), 0)

                    Dim wH204407 As Decimal = If((Dr1("tb1_H200207") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200207") & "' And 中CD = '" & Dr1("tb1_H200307") & "' And 小CD = '" & Dr1("tb1_H200407") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204107") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200207") & "' And 中CD = '" & Dr1("tb1_H200307") & "' And 小CD = '" & Dr1("tb1_H200407") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204107") & "'", ""), 0)

                    Dim wH204408 As Decimal = If((Dr1("tb1_H200208") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200208") & "' And 中CD = '" & Dr1("tb1_H200308") & "' And 小CD = '" & Dr1("tb1_H200408") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204108") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200208") & "' And 中CD = '" & Dr1("tb1_H200308") & "' And 小CD = '" & Dr1("tb1_H200408") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204108") & "'", ""), 0)

                    Dim wH204409 As Decimal = If((Dr1("tb1_H200209") <> "" And
                        Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200209") & "' And 中CD = '" & Dr1("tb1_H200309") & "' And 小CD = '" & Dr1("tb1_H200409") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204109") & "'", "") <> 0), Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & Dr1("tb1_H200209") & "' And 中CD = '" & Dr1("tb1_H200309") & "' And 小CD = '" & Dr1("tb1_H200409") & "' And DIV = 2 And 療食区分 = 1 And F0007 = '" & Dr1("tb1_H204109") & "'", ""), 0)

                    ' These six columns are not looked up. They keep their stored values and count
                    ' toward the H2204 total.
                    Dim wH204410 As Decimal = Dr1("tb1_H204410")
                    Dim wH204411 As Decimal = Dr1("tb1_H204411")
                    Dim wH204412 As Decimal = Dr1("tb1_H204412")
                    Dim wH204413 As Decimal = Dr1("tb1_H204413")
                    Dim wH204414 As Decimal = Dr1("tb1_H204414")
                    Dim wH204415 As Decimal = Dr1("tb1_H204415")

                    ' SS is reused, so it must be cleared here; otherwise the UPDATE would be
                    ' appended to the select text.
                    SS = ""
                    SS &= "UPDATE HENY08003 SET "
                    ' The Decimal is converted to text for the SQL, so the statement holds the
                    ' number as formatted at run time.
                    SS &= " H204401 =  " & wH204401
                    SS &= ",H204402 =  " & wH204402
                    SS &= ",H204403 =  " & wH204403
                    SS &= ",H204404 =  " & wH204404
                    SS &= ",H204405 =  " & wH204405
                    SS &= ",H204406 =  " & wH204406
                    SS &= ",H204407 =  " & wH204407
                    SS &= ",H204408 =  " & wH204408
                    SS &= ",H204409 =  " & wH204409
                    ' The UPDATE writes these six columns from the reader fields rather than the w
                    ' variables. The same values go back, so the columns stay unchanged.
                    SS += ",H204410 =  " & Dr1("tb1_H204410")
                    SS += ",H204411 =  " & Dr1("tb1_H204411")
                    SS += ",H204412 =  " & Dr1("tb1_H204412")
                    SS += ",H204413 =  " & Dr1("tb1_H204413")
                    SS += ",H204414 =  " & Dr1("tb1_H204414")
                    SS += ",H204415 =  " & Dr1("tb1_H204415")
                    ' Because + binds tighter than &, the fifteen Decimals are added first and
                    ' only the total is appended. For example, lookups of 5 and 2 with every other
                    ' lookup 0, plus H204410 = 1 and H204411 to H204415 all 0, give H2204 = 8, not
                    ' a string of digits.
                    SS &= ",H2204 =  " & wH204401 + wH204402 + wH204403 + wH204404 + wH204405 + wH204406 + wH204407 + wH204408 + wH204409 + wH204410 + wH204411 + wH204412 + wH204413 + wH204414 + wH204415
                    ' PKSEQ identifies the row just read, so each UPDATE touches exactly the row
                    ' whose values were used.
                    SS += " where PKSEQ = " & Dr1("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as it is computed. A failure partway leaves
                    ' earlier rows already updated, because no transaction is opened here.
                    _database.ExecuteSql(SS, -1)

                End While
            End If

            変更7A転3 = True

        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which step failed.
            ' The original exception is kept as InnerException.
            Throw New Exception("変更7A転3 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure. Dr1 is Nothing only if ExecuteSql2 threw before
            ' returning a reader.
            If Dr1 IsNot Nothing Then Dr1.Dispose()
        End Try

    End Function

End Class
