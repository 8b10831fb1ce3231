' For each HENY08001 row matching the class's FiscalYear, PrefectureNumber and InsurerNumber,
' 変更7A転1 refreshes H0012, the nine slots H104401–H104409 and the total H1204, then writes the row
' back. Each slot's value comes from Refer2 on 附表分解F, keyed by the row's own code triplet and
' F0007 value. H0012 comes from 地単事業設定. Those three properties and _database must be set before
' the call. The method returns True when every row is processed and wraps any failure in an
' exception named after itself.
Partial Public Class ClsKousin更新

    '---------------------------------------------------------------
    '   変更７ー１　
    '---------------------------------------------------------------
    Public Function 変更7A転1() As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the query itself
        ' throws.
        Dim dbReader As Odbc.OdbcDataReader = Nothing
        ' Stays False unless the whole loop finishes. A failure rethrows instead of returning, so
        ' a caller never actually sees False.
        Dim wReturn As Boolean = False

        ' The select list aliases each column with a tb1_ prefix, and every later dbReader lookup
        ' uses those aliased names, so a renamed column must change in both places.
        Dim wSql As String = "select "
        wSql = wSql & " tb1.PKSEQ as tb1_PKSEQ"
        wSql = wSql & ",tb1.H0012 as tb1_H0012"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        wSql = wSql & ",tb1.NENDO as tb1_NENDO"
        ' H104101–H104109 are not updated. Each one supplies the F0007 filter value for the
        ' matching slot 1–9 lookup.
        wSql = wSql & ",tb1.H104101 as tb1_H104101"
        wSql = wSql & ",tb1.H104102 as tb1_H104102"
        wSql = wSql & ",tb1.H104103 as tb1_H104103"
        wSql = wSql & ",tb1.H104104 as tb1_H104104"
        wSql = wSql & ",tb1.H104105 as tb1_H104105"
        wSql = wSql & ",tb1.H104106 as tb1_H104106"
        wSql = wSql & ",tb1.H104107 as tb1_H104107"
        wSql = wSql & ",tb1.H104108 as tb1_H104108"
        wSql = wSql & ",tb1.H104109 as tb1_H104109"
        ' H104401–H104409 are recomputed below. H104410–H104415 are only read so they can be
        ' written back and added into H1204.
        wSql = wSql & ",tb1.H104401 as tb1_H104401"
        wSql = wSql & ",tb1.H104402 as tb1_H104402"
        wSql = wSql & ",tb1.H104403 as tb1_H104403"
        wSql = wSql & ",tb1.H104404 as tb1_H104404"
        wSql = wSql & ",tb1.H104405 as tb1_H104405"
        wSql = wSql & ",tb1.H104406 as tb1_H104406"
        wSql = wSql & ",tb1.H104407 as tb1_H104407"
        wSql = wSql & ",tb1.H104408 as tb1_H104408"
        wSql = wSql & ",tb1.H104409 as tb1_H104409"
        wSql = wSql & ",tb1.H104410 as tb1_H104410"
        wSql = wSql & ",tb1.H104411 as tb1_H104411"
        wSql = wSql & ",tb1.H104412 as tb1_H104412"
        wSql = wSql & ",tb1.H104413 as tb1_H104413"
        wSql = wSql & ",tb1.H104414 as tb1_H104414"
        wSql = wSql & ",tb1.H104415 as tb1_H104415"
        ' The columns come in triplets per slot n (H1002n, H1003n, H1004n), which become the 大CD,
        ' 中CD and 小CD filter for slot n. They are listed slot by slot, not grouped by prefix.
        wSql = wSql & ",tb1.H100201 as tb1_H100201"
        wSql = wSql & ",tb1.H100301 as tb1_H100301"
        wSql = wSql & ",tb1.H100401 as tb1_H100401"
        wSql = wSql & ",tb1.H100202 as tb1_H100202"
        wSql = wSql & ",tb1.H100302 as tb1_H100302"
        wSql = wSql & ",tb1.H100402 as tb1_H100402"
        wSql = wSql & ",tb1.H100203 as tb1_H100203"
        wSql = wSql & ",tb1.H100303 as tb1_H100303"
        wSql = wSql & ",tb1.H100403 as tb1_H100403"
        wSql = wSql & ",tb1.H100204 as tb1_H100204"
        wSql = wSql & ",tb1.H100304 as tb1_H100304"
        wSql = wSql & ",tb1.H100404 as tb1_H100404"
        wSql = wSql & ",tb1.H100205 as tb1_H100205"
        wSql = wSql & ",tb1.H100305 as tb1_H100305"
        wSql = wSql & ",tb1.H100405 as tb1_H100405"
        wSql = wSql & ",tb1.H100206 as tb1_H100206"
        wSql = wSql & ",tb1.H100306 as tb1_H100306"
        wSql = wSql & ",tb1.H100406 as tb1_H100406"
        wSql = wSql & ",tb1.H100207 as tb1_H100207"
        wSql = wSql & ",tb1.H100307 as tb1_H100307"
        wSql = wSql & ",tb1.H100407 as tb1_H100407"
        wSql = wSql & ",tb1.H100208 as tb1_H100208"
        wSql = wSql & ",tb1.H100308 as tb1_H100308"
        wSql = wSql & ",tb1.H100408 as tb1_H100408"
        wSql = wSql & ",tb1.H100209 as tb1_H100209"
        wSql = wSql & ",tb1.H100309 as tb1_H100309"
        wSql = wSql & ",tb1.H100409 as tb1_H100409"
        ' H1204 is read here but never used from the reader, because it is always overwritten with
        ' a freshly computed sum.
        wSql = wSql & ",tb1.H1204 as tb1_H1204"

        ' NENDO is compared as a quoted string, while TCD and HCD are concatenated unquoted, so
        ' they are compared as numbers.
        wSql = wSql & " from HENY08001 as tb1"
        wSql = wSql & " where " & _
                            "tb1.NENDO = '" & FiscalYear & "'" & _
                    " and " & "tb1.TCD = " & PrefectureNumber.ToString & "" & _
                    " and " & "tb1.HCD = " & InsurerNumber.ToString & "" & _
                    ";"

        Try

            ' ExecuteSql2 returns an open OdbcDataReader. The updates below run through the same
            ' _database object while this reader is still being read.
            dbReader = _database.ExecuteSql2(wSql, -1)
            ' With no matching rows nothing is updated, and the method still reports success.
            If dbReader.HasRows Then
                ' Each row is handled on its own: compute nine slot values, build one UPDATE,
                ' execute it, then move to the next row.
                While (dbReader.Read())

                    ' fukusi1–fukusi9 are declared inside the loop, so they start at 0 for each
                    ' row.
                    Dim sUpSql As String
                    Dim fukusi1 As Decimal
                    Dim fukusi2 As Decimal
                    Dim fukusi3 As Decimal
                    Dim fukusi4 As Decimal
                    Dim fukusi5 As Decimal
                    Dim fukusi6 As Decimal
                    Dim fukusi7 As Decimal
                    Dim fukusi8 As Decimal
                    Dim fukusi9 As Decimal

                    ' Slot 1 gets the Refer2 result only when the row's 大CD code is non-empty and
                    ' the result is non-zero, otherwise 0. The filter adds DIV = 1 and 療食区分 = 1 to
                    ' the row's TCD/HCD/NENDO, the slot's code triplet and F0007. Because VB's And
                    ' evaluates both sides, Refer2 is called even when the code is empty.
                    fukusi1 = If(dbReader("tb1_H100201") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100201") & "' And 中CD = '" & dbReader("tb1_H100301") & "' And 小CD = '" & dbReader("tb1_H100401") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104101") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100201") & "' And 中CD = '" & dbReader("tb1_H100301") & "' And 小CD = '" & dbReader("tb1_H100401") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104101") & "'", "") _
                                  , 0)
                    ' Same rule as slot 1, using the slot 2 columns (H100202, H100302, H100402,
                    ' H104102).
                    fukusi2 = If(dbReader("tb1_H100202") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100202") & "' And 中CD = '" & dbReader("tb1_H100302") & "' And 小CD = '" & dbReader("tb1_H100402") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104102") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100202") & "' And 中CD = '" & dbReader("tb1_H100302") & "' And 小CD = '" & dbReader("tb1_H100402") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104102") & "'", "") _
                                  , 0)
                    ' Slots 3 to 9 repeat the pattern with their own digit in each column name. A
                    ' new slot needs its columns in the select list, a fukusi variable, a SET
                    ' entry and a term in the H1204 sum.
                    fukusi3 = If(dbReader("tb1_H100203") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100203") & "' And 中CD = '" & dbReader("tb1_H100303") & "' And 小CD = '" & dbReader("tb1_H100403") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104103") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100203") & "' And 中CD = '" & dbReader("tb1_H100303") & "' And 小CD = '" & dbReader("tb1_H100403") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104103") & "'", "") _
                                  , 0)
                    fukusi4 = If(dbReader("tb1_H100204") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100204") & "' And 中CD = '" & dbReader("tb1_H100304") & "' And 小CD = '" & dbReader("tb1_H100404") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104104") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100204") & "' And 中CD = '" & dbReader("tb1_H100304") & "' And 小CD = '" & dbReader("tb1_H100404") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104104") & "'", "") _
                                  , 0)
                    fukusi5 = If(dbReader("tb1_H100205") <> "" And _
                                     Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100205") & "' And 中CD = '" & dbReader("tb1_H100305") & "' And 小CD = '" & dbReader("tb1_H100405") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104105") & "'", "") <> 0, _
                                     Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100205") & "' And 中CD = '" & dbReader("tb1_H100305") & "' And 小CD = '" & dbReader("tb1_H100405") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104105") & "'", "") _
                                   , 0)
                    fukusi6 = If(dbReader("tb1_H100206") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100206") & "' And 中CD = '" & dbReader("tb1_H100306") & "' And 小CD = '" & dbReader("tb1_H100406") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104106") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100206") & "' And 中CD = '" & dbReader("tb1_H100306") & "' And 小CD = '" & dbReader("tb1_H100406") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104106") & "'", "") _
                                  , 0)
                    fukusi7 = If(dbReader("tb1_H100207") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100207") & "' And 中CD = '" & dbReader("tb1_H100307") & "' And 小CD = '" & dbReader("tb1_H100407") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104107") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100207") & "' And 中CD = '" & dbReader("tb1_H100307") & "' And 小CD = '" & dbReader("tb1_H100407") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104107") & "'", "") _
                                  , 0)
                    fukusi8 = If(dbReader("tb1_H100208") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100208") & "' And 中CD = '" & dbReader("tb1_H100308") & "' And 小CD = '" & dbReader("tb1_H100408") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104108") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100208") & "' And 中CD = '" & dbReader("tb1_H100308") & "' And 小CD = '" & dbReader("tb1_H100408") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104108") & "'", "") _
                                  , 0)
                    fukusi9 = If(dbReader("tb1_H100209") <> "" And _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100209") & "' And 中CD = '" & dbReader("tb1_H100309") & "' And 小CD = '" & dbReader("tb1_H100409") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104109") & "'", "") <> 0, _
                                    Refer2("附表分解F", "地単被保険者数", "TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And NENDO = '" & dbReader("tb1_NENDO") & "' And 大CD = '" & dbReader("tb1_H100209") & "' And 中CD = '" & dbReader("tb1_H100309") & "' And 小CD = '" & dbReader("tb1_H100409") & "' And DIV = 1 And 療食区分 = 1 And F0007 = '" & dbReader("tb1_H104109") & "'", "") _
                                  , 0)

                    ' These six are converted to Decimal only for the H1204 sum. The SET clauses
                    ' below write the raw reader values instead.
                    Dim h104410 As Decimal = dbReader("tb1_H104410")
                    Dim h104411 As Decimal = dbReader("tb1_H104411")
                    Dim h104412 As Decimal = dbReader("tb1_H104412")
                    Dim h104413 As Decimal = dbReader("tb1_H104413")
                    Dim h104414 As Decimal = dbReader("tb1_H104414")
                    Dim h104415 As Decimal = dbReader("tb1_H104415")

                    'UPDATE
                    sUpSql = "UPDATE HENY08001 SET "
                    ' H0012 is replaced with Refer2's 一般被保険者数 from 地単事業設定 for the same TCD, HCD
                    ' and NENDO, ignoring the codes used by the slots.
                    sUpSql = sUpSql & " H0012 =  " & Refer2("地単事業設定", "一般被保険者数", "TCD = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & " And " & "NENDO" & " = " & "'" & dbReader("tb1_NENDO") & "'", "")
                    ' Slot values are concatenated as Decimal text, so a zero slot is written as 0
                    ' rather than left unchanged.
                    sUpSql = sUpSql & ",H104401 =  " & fukusi1
                    sUpSql = sUpSql & ",H104402 =  " & fukusi2
                    sUpSql = sUpSql & ",H104403 =  " & fukusi3
                    sUpSql = sUpSql & ",H104404 =  " & fukusi4
                    sUpSql = sUpSql & ",H104405 =  " & fukusi5
                    sUpSql = sUpSql & ",H104406 =  " & fukusi6
                    sUpSql = sUpSql & ",H104407 =  " & fukusi7
                    sUpSql = sUpSql & ",H104408 =  " & fukusi8
                    sUpSql = sUpSql & ",H104409 =  " & fukusi9
                    ' H104410–H104415 are written back with the values just read, so they remain
                    ' the same apart from any reformatting.
                    sUpSql = sUpSql & ",H104410 =  " & dbReader("tb1_H104410")
                    sUpSql = sUpSql & ",H104411 =  " & dbReader("tb1_H104411")
                    sUpSql = sUpSql & ",H104412 =  " & dbReader("tb1_H104412")
                    sUpSql = sUpSql & ",H104413 =  " & dbReader("tb1_H104413")
                    sUpSql = sUpSql & ",H104414 =  " & dbReader("tb1_H104414")
                    sUpSql = sUpSql & ",H104415 =  " & dbReader("tb1_H104415")
                    ' H1204 is the sum of all fifteen values. For example, if slot 1 yields 120,
                    ' the other slots yield 0 and H104410–H104415 hold 5 each, H1204 = 120 + 6 × 5
                    ' = 150.
                    sUpSql = sUpSql & ",H1204 =  " & (fukusi1 + fukusi2 + fukusi3 + fukusi4 + fukusi5 + fukusi6 + fukusi7 + fukusi8 + fukusi9 + h104410 + h104411 + h104412 + h104413 + h104414 + h104415)

                    ' Each UPDATE targets a single row by its PKSEQ, read in the same pass, so
                    ' rows never affect one another.
                    sUpSql = sUpSql & " where " & "PKSEQ" & " = " & dbReader("tb1_PKSEQ") & ";"

                    ' Each row is updated as soon as it is computed. If a later row fails, the
                    ' earlier updates stay applied unless _database wraps them in a transaction
                    ' elsewhere.
                    _database.ExecuteSql(sUpSql, -1)

                End While

            End If

            ' Reached only after every row is updated, or immediately when there were no rows.
            wReturn = True
        Catch ex As Exception
            ' Prefixing the method name lets a caller tell which 変更 step failed, and the original
            ' exception is kept as InnerException.
            Throw New Exception("変更7A転1 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, releasing the reader.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

        ' On every non-throwing path this returns True.
        Return wReturn
    End Function

End Class
